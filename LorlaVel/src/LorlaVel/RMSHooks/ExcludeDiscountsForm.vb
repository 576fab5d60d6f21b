' Lets a user choose which cart discounts to exclude. The caller supplies the available discounts
' and the current exclusion list. Load fills a checked list and a list of earlier exclusions from
' them, and OK writes the result back into the exclusion list object. Both lists must be assigned
' before the form loads, since Load walks each with For Each. Restore All moves earlier exclusions
' back into the checked list, so they drop out unless ticked again.
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.DTOs
Imports LorlaVel.VSFramework.Base
Imports LorlaVel.VSFramework.Base.Wrappers

Namespace LorlaVel.RMSHooks
Public Class ExcludeDiscountsForm


    ''' <summary>
    ''' Discounts offered for exclusion; read only in Load, so setting DiscountList after the form
    ''' is shown changes nothing.
    ''' </summary>
    Private _discountList As List(Of CartDiscountDto)
    ''' <summary>
    ''' Shared with the caller: Load displays its contents and OK refills this same object in place.
    ''' </summary>
    Private _excludedDiscounts As List(Of CartDiscountDto)

#Region "button handlers"

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim idx As Integer
        ' Count - 1 makes the loop empty when there are no items, so an empty list needs no
        ' special case.
        For idx = 0 To clbDiscounts.Items.Count() - 1
            clbDiscounts.SetItemChecked(idx, True)
        Next
    End Sub

    Private Sub btnSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectNone.Click
        Dim idx As Integer
        For idx = 0 To clbDiscounts.Items.Count() - 1
            clbDiscounts.SetItemChecked(idx, False)
        Next
    End Sub

#End Region

#Region "properties"


    Public WriteOnly Property DiscountList() As List(Of CartDiscountDto)
        Set(ByVal value As List(Of CartDiscountDto))
            _discountList = value
        End Set
    End Property

    Public Property ExcludedDiscountList() As List(Of CartDiscountDto)
        Get
            Return _excludedDiscounts
        End Get
        Set(ByVal value As List(Of CartDiscountDto))
            _excludedDiscounts = value
        End Set
    End Property

#End Region

    Private Sub ExcludeDiscountsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set up available discounts

        clbDiscounts.BeginUpdate()
        clbDiscounts.Items.Clear()

        For Each discount As CartDiscountDto In _discountList
            clbDiscounts.Items.Add(New CartDiscountWrapper(discount))
        Next

        clbDiscounts.EndUpdate()


        ' Set up list of previously excluded discounts    

        lbPreviousExclusions.BeginUpdate()

        For Each exclusion As CartDiscountDto In _excludedDiscounts
            lbPreviousExclusions.Items.Add(New CartDiscountWrapper(exclusion))
        Next

        lbPreviousExclusions.EndUpdate()

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' This rewrites the very list the caller passed in: the earlier exclusions not restored,
        ' then the ticked discounts.
        _excludedDiscounts.Clear()

        ' Only exclusions still in the lower list survive; for example, with earlier exclusions A
        ' and B, then Restore All, then ticking only A, the list ends as A alone.
        For Each previousExclusion As CartDiscountWrapper In lbPreviousExclusions.Items
            _excludedDiscounts.Add(previousExclusion.CartDiscount)
        Next

        For Each checkedItem As CartDiscountWrapper In clbDiscounts.CheckedItems

            ' This only stops the same discount being added twice.
            If Not checkedItem.IsWrapperInRuleList(_excludedDiscounts) Then
                _excludedDiscounts.Add(checkedItem.CartDiscount)
            End If
        Next

    End Sub

    Private Sub btnRestoreAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreAll.Click

        clbDiscounts.BeginUpdate()

        ' Add items from previous exclusion list back to available discounts     
        For Each previousExclusion As CartDiscountWrapper In lbPreviousExclusions.Items
            ' Each wrapper moves across unchecked, so a restored discount is dropped from the
            ' exclusions on OK unless the user ticks it again.
            clbDiscounts.Items.Add(previousExclusion, False)

        Next

        clbDiscounts.EndUpdate()

        ' Remove all items from previous exclusion list
        lbPreviousExclusions.Items.Clear()

    End Sub

End Class
End Namespace
