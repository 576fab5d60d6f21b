' A dialog that lists the compliance problems that block an order submission and, depending on
' connector settings, offers a bypass button. The caller sets ComplianceProblems, IsManager and
' CurrentOrder before the dialog loads. The Load handler then fills the failure list and decides
' whether bypass is visible. BuildAddress turns a ShippingAddress into display text.
#Region " Imports "

Imports System.Text
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Configuration
#End Region

Namespace LorlaVel.RMSHooks
Public Class ComplianceErrorDialog

    Public Property ComplianceProblems() As List(Of ComplianceProblemReport)
        Get
            Return _complianceProblems
        End Get
        Set(ByVal val As List(Of ComplianceProblemReport))
            _complianceProblems = val
        End Set
    End Property
    Private _complianceProblems As List(Of ComplianceProblemReport)

    Public Property IsManager() As Boolean
        Get
            Return _isManager
        End Get
        Set(ByVal val As Boolean)
            _isManager = val
        End Set
    End Property
    ''' <summary>
    ''' Defaults to False, so unless the caller sets it, only the cashier override setting can
    ''' reveal the bypass button.
    ''' </summary>
    Private _isManager As Boolean = False

    Public Property CurrentOrder() As Order
        Get
            Return _currentOrder
        End Get

        Set(ByVal val As Order)
            _currentOrder = val
        End Set
    End Property
    Private _currentOrder As Order


    Private Sub ComplianceErrorDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' AndAlso binds tighter than OrElse, so the cashier override alone shows bypass, while the
        ' manager override needs IsManager too.
        If RMSConnectorSettings.Current.CashierOverrideCompliance OrElse RMSConnectorSettings.Current.ManagerOverrideCompliance AndAlso IsManager Then
            btnBypass.Visible = True
        End If

        ttComplianceError.SetToolTip(btnCancel, "Cancel the submission and return to the RMS transaction screen.")
        ttComplianceError.SetToolTip(btnBypass, "Bypass the compliance check to allow the order to be submitted.")

        ' ComplianceProblems must be set before the dialog loads; if it is Nothing, ToArray throws
        ' here.
        lbFailures.Items.AddRange(_complianceProblems.ToArray)
        ' Each report is listed by its Message property.
        lbFailures.DisplayMember = "Message"
    End Sub

    ''' <summary>
    ''' Skips empty parts. For example, Address1 "1 Main St", City "Springfield", State "IL" and
    ''' ZipCode "62701" give "1 Main St", a newline, then "Springfield, IL  62701", with no trailing
    ''' newline.
    ''' </summary>
    Private Function BuildAddress(ByVal address As ShippingAddress) As String
        Dim sb As New StringBuilder
        If (Not String.IsNullOrEmpty(address.Address1)) Then
            sb.AppendLine(address.Address1)
        End If
        If (Not String.IsNullOrEmpty(address.Address2)) Then
            sb.AppendLine(address.Address2)
        End If
        If (Not String.IsNullOrEmpty(address.City)) Then
            sb.Append(address.City)
            If (Not String.IsNullOrEmpty(address.State)) Then
                sb.Append(", ")
                sb.Append(address.State)
            End If
            If (Not String.IsNullOrEmpty(address.ZipCode)) Then
                sb.Append("  ")
                sb.Append(address.ZipCode)
            End If
        ElseIf (Not String.IsNullOrEmpty(address.State)) Then
            ' With no city, the state leads and the zip follows after two spaces.
            sb.Append(address.State)
            If (Not String.IsNullOrEmpty(address.ZipCode)) Then
                sb.Append("  ")
                sb.Append(address.ZipCode)
            End If
        ElseIf (Not String.IsNullOrEmpty(address.ZipCode)) Then
            sb.Append(address.ZipCode)
        End If
        Return sb.ToString
    End Function

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub


End Class
End Namespace
