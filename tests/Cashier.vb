Imports System.Windows.Forms

''' <summary>
''' Answers the dialogs that a job opens, as the cashier would: each answer, in order, waits for the
''' visible form that fits it and acts on it. Runs on the test's thread, inside the dialog's own loop.
''' </summary>
Public Class Cashier
    Private Shared ReadOnly Answers As New List(Of Tuple(Of Func(Of Form, Boolean), Action(Of Form)))
    Private Shared WithEvents Ticker As New Timer With {.Interval = 150}
    ''' <summary>The text of each message box answered so far.</summary>
    Public Shared ReadOnly Messages As New List(Of String)

    ''' <summary>Acts on the next form of type T once it is ready (when ready is given).</summary>
    Public Shared Sub Answer(Of T As Form)(ByVal act As Action(Of T), Optional ByVal ready As Func(Of T, Boolean) = Nothing)
        Answers.Add(Tuple.Create(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) TypeOf f Is T AndAlso (ready Is Nothing OrElse ready(DirectCast(f, T))),
            Sub(f) act(DirectCast(f, T))))
        Ticker.Start()
    End Sub

    ''' <summary>Presses a button of the next message box.</summary>
    Public Shared Sub Press(ByVal button As String)
        Answers.Add(Tuple.Create(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) f.GetType().Name = "MessageBoxForm",
            Sub(f)
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                Click(f, button)
            End Sub))
        Ticker.Start()
    End Sub

    ''' <summary>Clicks the button or toolbar button with that text anywhere on the form.</summary>
    Public Shared Sub Click(ByVal parent As Control, ByVal text As String)
        For Each c As Control In parent.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = text Then
                DirectCast(c, Button).PerformClick()
                Return
            End If
            If TypeOf c Is ToolStrip Then
                For Each item In DirectCast(c, ToolStrip).Items.OfType(Of ToolStripButton)().Where(Function(i) i.Text = text).ToList()
                    item.PerformClick()
                Next
            End If
            Click(c, text)
        Next
    End Sub

    ''' <summary>Answers not yet used; a test ends with none.</summary>
    Public Shared Function Pending() As Integer
        Dim count = Answers.Count
        Answers.Clear()
        Return count
    End Function

    ''' <summary>Watches from the start of a test: a dialog that no answer fits for 10 seconds is closed and counted.</summary>
    Public Shared Sub Watch()
        Unexpected.Clear()
        _waitingSince = DateTime.Now
        Ticker.Start()
    End Sub

    ''' <summary>The captions of the dialogs closed because no answer fitted them.</summary>
    Public Shared ReadOnly Unexpected As New List(Of String)
    Private Shared _waitingSince As DateTime
    Private Shared _waitingFor As Form

    Private Shared Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
        Dim top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
        If top Is Nothing OrElse Answers.Count = 0 OrElse Not Answers(0).Item1(top) Then
            If top IsNot _waitingFor Then
                _waitingFor = top
                _waitingSince = DateTime.Now
            ElseIf top IsNot Nothing AndAlso DateTime.Now - _waitingSince > TimeSpan.FromSeconds(10) Then
                Unexpected.Add(top.Text)
                top.Close()
            End If
            Return
        End If
        Dim answer = Answers(0)
        Answers.RemoveAt(0)
        _waitingSince = DateTime.Now
        top.BeginInvoke(answer.Item2, top) ' after this tick, so that a dialog it opens is answered too
    End Sub
End Class

''' <summary>
''' What every job's tests start and end with: loyalty processing on, no customer search at a new
''' transaction, a new POS day; at the end every dialog answered and none unexpected.
''' </summary>
Public MustInherit Class JobTests
    Protected Const Cashier101 As String = "cashier 101 Alice Baker" & vbLf & "register 1" & vbLf

    <NUnit.Framework.SetUp>
    Public Sub LoyaltyOn()
        LorlaVel.POSConnector.RMS.Configuration.RMSConnectorSettings.Current.NoLoyaltyProcessing = False
        LorlaVel.POSConnector.RMS.Configuration.RMSConnectorSettings.Current.SetValue("ShowPOSConnectorOnInitializeTransaction", False)
        LorlaVel.RMSHooks.HookUtils.CompletingTransaction = False
        Cashier.Watch()
    End Sub

    <NUnit.Framework.TearDown>
    Public Sub EveryDialogAnswered()
        NUnit.Framework.Assert.That(Cashier.Pending(), NUnit.Framework.Is.EqualTo(0), "dialogs that did not open")
        NUnit.Framework.Assert.That(Cashier.Unexpected, NUnit.Framework.Is.Empty, "dialogs that were not expected")
    End Sub

    ''' <summary>Searches the open customer window for the text and selects the first customer found; look sees the window first.</summary>
    Protected Shared Sub ChooseCustomer(ByVal search As String, Optional ByVal look As Action(Of LorlaVel.POSConnector.Core.CustomerView) = Nothing)
        Cashier.Answer(Of LorlaVel.POSConnector.Core.CustomerView)(
            Sub(f)
                If look IsNot Nothing Then look(f)
                f.Controls.OfType(Of TextBox)().Single().Text = search
                Cashier.Click(f, "Find")
                Cashier.Click(f, "Select")
            End Sub)
    End Sub
End Class
