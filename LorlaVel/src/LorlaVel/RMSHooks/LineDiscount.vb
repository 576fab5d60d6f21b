' Pairs a product discount amount with an order discount amount.
Namespace LorlaVel.RMSHooks
	Public Class LineDiscount
		Public Property ProductDiscount As Decimal

		Public Property OrderDiscount As Decimal
	End Class
End Namespace
