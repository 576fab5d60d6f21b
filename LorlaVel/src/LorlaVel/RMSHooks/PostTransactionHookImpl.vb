' Runs the post-transaction hook step and logs how long it took. An exception is logged and shown
' to the cashier in a message box, and the method still returns True.
Imports System.Data.SqlClient
Imports LorlaVel.VSFramework.Logging

Namespace LorlaVel.RMSHooks
	Public Class PostTransactionHookImpl
		Inherits BaseHookImpl

		Public Sub New(ByVal session As Object)
			MyBase.New(session)
		End Sub

		Public Function Process(ByVal session As Object) As Boolean
			Dim startTime As DateTime = DateTime.Now

			Try

			Catch ex As Exception
				Logger.LogException(LogCategory.None, ex, "PostTransactionHook")
				MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Load Customer Error")
			End Try

			' Runs after the Try, so the time is logged whether or not an exception was caught.
			LogProcessTime("PostTransactionHook", startTime)

			Return True
		End Function


	End Class
End Namespace
