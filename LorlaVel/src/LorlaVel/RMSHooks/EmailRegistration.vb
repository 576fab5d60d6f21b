' A dialog that registers an email address with the remote order-processing service, or updates
' the address of a given customer, and joins that customer to the subscriber groups checked in the
' list. Each service call is asynchronous. Its completion handler starts the next call, so one
' Save click runs a chain: register or save, then reload the customer, then UpdateGroups, which
' saves one missing membership per round trip before closing with OK. Completion handlers may run
' off the UI thread, so control access goes through the delegate wrappers near the end, which
' marshal with Invoke. Every cancel or failure hides the progress bar and re-checks the Save
' button so the user can try again.
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.VSFramework.Wrappers
Imports LorlaVel.POSConnector
Imports LorlaVel.POSConnector.Core
Imports System.Text.RegularExpressions

Namespace LorlaVel.RMSHooks
Public Class EmailRegistration

    ''' <summary>
    ''' Shared by all instances of the form, so after one successful fetch later dialogs reuse the
    ''' cached list without a service call. It is reset to Nothing on cancel or error, so the next
    ''' Load fetches again.
    ''' </summary>
    Shared _groupList As List(Of SubscriberGroup)

    ''' <summary>
    ''' With no cache, it shows progress and starts the fetch, and GetSubscriberGroups_Completed
    ''' fills the list later; with a cache, it fills the list at once.
    ''' </summary>
    Private Sub LoadGroupList()
        If _groupList Is Nothing Then
            ShowProgressBar.Invoke("Loading available subscriber groups from lorlaVel...")

            With HookUtils.GetOrderProcessingWebService
                AddHandler .GetAllSubscriberGroupsCompleted, AddressOf GetSubscriberGroups_Completed
                .GetAllSubscriberGroupsAsync(SubscriberGroupEntities.None)
            End With
        Else
            PopulateGroupList.Invoke()
        End If
    End Sub

    Private Sub GetSubscriberGroups_Completed(ByVal sender As Object, ByVal e As GetAllSubscriberGroupsCompletedEventArgs)
        HideProgressBar.Invoke()
        ' Re-evaluated here because Load may already have put the customer's address into the text
        ' box.
        SetSaveButtonState()

        If e.Cancelled Then
            _groupList = Nothing

            Return
        End If

        If e.Error IsNot Nothing Then
            MessageBox.Show("Unable to display subscribtion groups.  lorlaVel server is currently unavailable.", _
                            "lorlaVel POS Connector", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)

            _groupList = Nothing

            Return
        End If


        _groupList = New List(Of SubscriberGroup)

        If e.Result IsNot Nothing Then
            For Each g As SubscriberGroup In e.Result
                ' SignupAllowed is tested as a bit set. If it holds EmailAutoRegistration plus
                ' other bits, the And keeps only that bit and the test passes; if that bit is
                ' absent the And gives zero and the group is left out of the dialog.
                If (g.SignupAllowed And SignupPoints.EmailAutoRegistration) = SignupPoints.EmailAutoRegistration Then
                    _groupList.Add(g)
                End If
            Next
        End If

        PopulateGroupList.Invoke()
    End Sub


    'Obviously only called from UI Thread 
    Private Sub PopulateGroupListImpl()
        ' The reply can arrive after the form has closed, and then there is no list to fill.
        If clbGroups.IsDisposed Or clbGroups.Disposing Then Return

        ' BeginUpdate and EndUpdate stop the list from redrawing once per added item while it is
        ' rebuilt.
        clbGroups.BeginUpdate()
        clbGroups.Items.Clear()

        For Each g As SubscriberGroup In _groupList
            clbGroups.Items.Add(New SubscriberGroupWrapper(g))
        Next

        clbGroups.EndUpdate()
    End Sub

    ''' <summary>
    ''' Returns whether the form was skipped or not
    ''' </summary>
    Public ReadOnly Property Skip() As Boolean
        'notmally set to false, set to true only if user choose to skip
        Get
            Return _skip
        End Get
    End Property

    Public WriteOnly Property AutoDisplay() As Boolean
        Set(ByVal Value As Boolean)
            _autoDisplay = Value
        End Set
    End Property

    ''' <summary>
    '''  Allows to to set the customer, should be called before Showform/show method
    ''' </summary>
    Public Property Customer() As Customer
        'allows uses to set the customer, should be called before Showform/show method
        Get
            Return _customer
        End Get
        Set(ByVal Value As Customer)
            _customer = Value
        End Set
    End Property

    ''' <summary>
    ''' Disabled at once so a second click can't start a second request while one is running;
    ''' failure paths turn it back on through SetSaveButtonState.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        btnSave.Enabled = False
        If _customer Is Nothing Then
            RegisterEmail()
        Else
            UpdateCustomerEmail()
        End If
    End Sub

    ''' <summary>
    ''' Sends the typed address, the signup point, the entity set to load and the Ids of the checked
    ''' groups in one request, so a single match needs no later membership calls.
    ''' </summary>
    Private Sub RegisterEmail()


        With HookUtils.GetOrderProcessingWebService
            AddHandler .RegisterEmailAddressCompleted, AddressOf ProcessCompletedEmailRegistration
            .RegisterEmailAddressAsync( _
                GetControlText.Invoke(txtEmailAddress) _
                , SignupPoints.EmailAutoRegistration _
                , loadCustomerEntities _
                , GroupsToJoin().ToArray)


        End With

        ' The progress bar is shown after the request starts; the completion handler hides it on
        ' every failure path.
        ShowProgressBar.Invoke(String.Format("Registering {0}...", GetControlText.Invoke(txtEmailAddress)))
    End Sub

    Private Sub ProcessCompletedEmailRegistration(ByVal sender As Object, ByVal e As RegisterEmailAddressCompletedEventArgs)
        If e.Cancelled Then
            HideProgressBar.Invoke()
            SetSaveButtonState()
            Return
        End If

        If e.Error IsNot Nothing Then
            MessageBox.Show(String.Format("Email registration for address {0} failed.  lorlaVel service is not available. {1}", _
                           GetControlText.Invoke(txtEmailAddress), _
                            e.Error.Message), _
                           "lorlaVel POS Connector", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            HideProgressBar.Invoke()
            SetSaveButtonState()
            Return
        End If

        ' The result is an array of customers that hold the address. Nothing or an empty array is
        ' a failure, one element is the registered customer, and more than one needs the user to
        ' choose.
        If e.Result Is Nothing OrElse e.Result.GetLength(0) = 0 Then

            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat("Email registration for address {0} failed.  lorlaVel service is not available.", _
                            GetControlText.Invoke(txtEmailAddress))

            For Each p As ProblemReport In e.problems
                sb.AppendLine()
                sb.AppendFormat("Problem: {0} ({1})", p.Message, p.Number)
            Next

            MessageBox.Show(sb.ToString(), _
                "lorlaVel POS Connector", _
                 MessageBoxButtons.OK, _
                 MessageBoxIcon.Exclamation)
            HideProgressBar.Invoke()
            SetSaveButtonState()

            Return
        ElseIf e.Result.GetLength(0) = 1 Then
            ' The groups went with the registration request, so the dialog closes here without
            ' calling UpdateGroups, and Customer now returns this result.
            _customer = e.Result(0)
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Return
        Else
            ' Several customers share the address. Cancel returns and leaves this dialog open for
            ' another try. A picked existing customer gets the group joins. Otherwise a new customer
            ' is created for the typed address.
            Using dup As New DuplicateCustomerResolution
                ' The array is copied into a new list for the resolution dialog.
                dup.DuplicateCustomers = New List(Of Customer)(e.Result)
                dup.ShowLoadButton = True
                'Show ResolvedCustomer with duplicate set of customers
                If dup.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    HideProgressBar.Invoke()
                    SetSaveButtonState()
                    Return
                End If

                If dup.ExistingCustomer IsNot Nothing Then
                    _customer = dup.ExistingCustomer
                    UpdateGroups()

                    Return
                Else
                    ' Starts a chain of save, reload and UpdateGroups, and that chain closes this
                    ' form when it ends.
                    CreateEmailCustomer(GetControlText.Invoke(txtEmailAddress))
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Only reached when a Customer was set before showing. An unchanged address skips the save and
    ''' goes straight to the group joins.
    ''' </summary>
    Private Sub UpdateCustomerEmail()
        If _customer.EmailAddress = txtEmailAddress.Text Then
            ShowProgressBar.Invoke("")
            UpdateGroups()
            Return
        End If

        ' Confirmation is asked only when an existing address would be replaced; a customer with
        ' no address is saved without asking.
        If Not String.IsNullOrEmpty(_customer.EmailAddress) Then
            Dim answer As DialogResult
            answer = MessageBox.Show(Me, _
                "Are you sure you want to change this customers email address?", _
                "lorlaVel POS Connector", _
                MessageBoxButtons.YesNo, _
                MessageBoxIcon.Question)

            If answer = Windows.Forms.DialogResult.No Then
                ' The button is re-enabled directly, because no progress bar was shown on this
                ' path.
                btnSave.Enabled = True
                Return
            End If
        End If

        With HookUtils.GetOrderProcessingWebService
            AddHandler .SaveCustomerCompleted, AddressOf ProcessCompletedSaveCustomer
            ' The new address is written into the held customer before the save, so this object
            ' carries it even if the save then fails.
            _customer.EmailAddress = txtEmailAddress.Text
            .SaveCustomerAsync(_customer, False, True)
        End With

        ShowProgressBar.Invoke(String.Format("Updating {0}...", GetControlText.Invoke(txtEmailAddress)))
    End Sub

    ''' <summary>
    ''' A successful save is followed by a reload by Id, so the customer comes back with the same
    ''' entity set as the other paths before UpdateGroups compares memberships.
    ''' </summary>
    Private Sub ProcessCompletedSaveCustomer(ByVal sender As Object, ByVal e As SaveCustomerCompletedEventArgs)
        If e.Cancelled Then
            HideProgressBar.Invoke()
            SetSaveButtonState()

            Return
        End If

        If e.Error IsNot Nothing Then
            MessageBox.Show(String.Format("Unable to update email address: {0}  lorlaVel service is not available. {1}", _
                                          GetControlText.Invoke(txtEmailAddress), _
                                          e.Error.Message), _
                            "lorlaVel POS Connector", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            HideProgressBar.Invoke()
            SetSaveButtonState()
            Return
        End If

        If e.Result Is Nothing Then
            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat("Unable to update email address: {0}", GetControlText.Invoke(txtEmailAddress))

            If e.problems IsNot Nothing Then
                For Each p As ProblemReport In e.problems
                    sb.AppendLine()
                    sb.AppendFormat("  {0} ({1}).", p.Message, p.Number)
                Next
            End If

            MessageBox.Show(sb.ToString(), _
                "lorlaVel POS Connector", _
                 MessageBoxButtons.OK, _
                 MessageBoxIcon.Exclamation)

            HideProgressBar.Invoke()
            SetSaveButtonState()

            Return
        End If

        LoadExistingCustomer(e.Result)
    End Sub

    ''' <summary>
    ''' Used after an address update and after a new customer is created. UpdateProgressBar only
    ''' changes the text, because the bar is already showing on both paths.
    ''' </summary>
    Private Sub LoadExistingCustomer(ByVal customer As Customer)
        UpdateProgressBar.Invoke("Loading additional customer information...")

        With HookUtils.GetOrderProcessingWebService
            AddHandler .LoadCustomerCompleted, AddressOf LoadCustomerCompleted
            .LoadCustomerAsync(customer.Id, loadCustomerEntities)
        End With
    End Sub

    ''' <summary>
    ''' The account number comes from a quick-set button's Tag. On success that customer replaces
    ''' _customer and gets the checked groups, and the typed address is not used.
    ''' </summary>
    Private Sub LoadQuickSetCustomer(ByVal accountNumber As String)
        ShowProgressBar.Invoke(String.Format("Loading quick-set customer {0}...", accountNumber))

        With HookUtils.GetOrderProcessingWebService
            AddHandler .LoadCustomerFromAccountNumberCompleted, AddressOf LoadQuickSetCustomerCompleted
            .LoadCustomerFromAccountNumberAsync(accountNumber, loadCustomerEntities)
        End With
    End Sub

    Private Sub LoadQuickSetCustomerCompleted(ByVal sender As Object, ByVal e As LoadCustomerFromAccountNumberCompletedEventArgs)
        If e.Cancelled Then
            HideProgressBar.Invoke()
            SetSaveButtonState()
            Return
        End If

        If e.Error IsNot Nothing Then
            MessageBox.Show(String.Format("Loading quick-set customer information failed.  lorlaVel service is not available. {0}", _
                                        e.Error.Message), _
                                        "lorlaVel POS Connector", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation)
            HideProgressBar.Invoke()
            SetSaveButtonState()
            Return
        End If

        If e.Result Is Nothing Then
            MessageBox.Show("The quick-set customer was not found in lorlaVel.", _
                            "lorlaVel POS Connector", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            HideProgressBar.Invoke()
            SetSaveButtonState()
            Return
        End If

        _customer = e.Result
        UpdateGroups()
    End Sub

    Private Sub LoadCustomerCompleted(ByVal sender As Object, ByVal e As LoadCustomerCompletedEventArgs)

        If e.Cancelled Then
            HideProgressBar.Invoke()
            SetSaveButtonState()
            Return
        End If

        If e.Error IsNot Nothing Then
            MessageBox.Show(String.Format("Loading customer information for {0} failed.  lorlaVel service is not available. {1}", _
                           GetControlText.Invoke(txtEmailAddress), _
                            e.Error.Message), _
                           "lorlaVel POS Connector", _
                           MessageBoxButtons.OK, _
                           MessageBoxIcon.Exclamation)
            HideProgressBar.Invoke()
            SetSaveButtonState()
            Return
        End If

        _customer = e.Result
        UpdateGroups()
    End Sub

    ''' <summary>
    ''' Each change re-runs the address pattern check that enables or disables Save.
    ''' </summary>
    Private Sub txtEmailAddress_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmailAddress.TextChanged
        SetSaveButtonState()
    End Sub

    ''' <summary>
    ''' Skip also closes with OK, so callers must read the Skip property to tell a skip from a
    ''' registration.
    ''' </summary>
    Private Sub btnSkip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSkip.Click
        _skip = True
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' The group fetch only starts here and finishes later. Setting the text raises TextChanged,
    ''' which sets the Save button state before any reply comes back.
    ''' </summary>
    Private Sub EmailRegistration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadGroupList()
        If _customer IsNot Nothing Then
            If _customer.EmailAddress IsNot Nothing Then txtEmailAddress.Text = _customer.EmailAddress
        End If


        InitializeQuickSetButtons()
    End Sub


#Region "Worker Thread UTILITY CALLS"

    ''' <summary>
    ''' Cancel moves 60 pixels below the Skip button; HideSkipButton puts Cancel back on Skip's own
    ''' spot so there is no gap.
    ''' </summary>
    Public Sub ShowSkipButton()
        btnSkip.Enabled = True
        btnSkip.Visible = True
        btnCancel.Location = New Point(btnSkip.Location.X, btnSkip.Location.Y + 60)
    End Sub

    Public Sub HideSkipButton()
        btnSkip.Enabled = False
        btnSkip.Visible = False
        btnCancel.Location = New Point(btnSkip.Location.X, btnSkip.Location.Y)
    End Sub

    ''' <summary>
    ''' Collects the checked groups the customer is not yet a member of. With A and B checked and
    ''' membership only in B, the tracker holds A alone; with nothing left to add, the form closes
    ''' at once. GroupMemberships must not be Nothing, since the List constructor throws on a null
    ''' collection.
    ''' </summary>
    Private Sub UpdateGroups()
        Dim memberships As New List(Of SubscriberGroupMembership)(_customer.GroupMemberships)
        Dim tracker As New TrackerList(Of SubscriberGroupWrapper)
        tracker.List = New List(Of SubscriberGroupWrapper)


        For Each checkedGroup As SubscriberGroupWrapper In GetCheckedListBoxItems.Invoke(clbGroups)
            If Not IsGroupInMembershipList(checkedGroup.Group, memberships) Then
                tracker.List.Add(checkedGroup)
            End If
        Next

        If tracker.List.Count = 0 Then
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Return
        End If

        SaveGroupMembership(tracker)
    End Sub

    ''' <summary>
    ''' Saves one membership for the tracker's current item and passes the tracker as user state, so
    ''' ProcessSavedMembership knows which group it was and where to continue.
    ''' </summary>
    Private Sub SaveGroupMembership(ByVal tracker As TrackerList(Of SubscriberGroupWrapper))
        UpdateProgressBar.Invoke(String.Format("Adding membership to {0}...", tracker.List(tracker.Index).ToString))

        With HookUtils.GetOrderProcessingWebService
            AddHandler .SaveSubscriberGroupMembershipCompleted, AddressOf ProcessSavedMembership

            Dim membership As New SubscriberGroupMembership

            membership.SubscriberGroupId = tracker.List(tracker.Index).Group.Id
            membership.CustomerId = _customer.Id
            membership.SignupSource = SignupPoints.EmailAutoRegistration
            ' Created is stamped in UTC on the client.
            membership.Created = Date.UtcNow

            .SaveSubscriberGroupMembershipAsync(membership, False, False, tracker)
        End With
    End Sub

    ''' <summary>
    ''' A failed group only shows a message. The index still moves on and the next group is tried,
    ''' and after the last one the form closes with OK even if some saves failed.
    ''' </summary>
    Private Sub ProcessSavedMembership(ByVal sender As Object, ByVal e As SaveSubscriberGroupMembershipCompletedEventArgs)
        If e.Cancelled Then
            HideProgressBar.Invoke()
            SetSaveButtonState()
            Return
        End If

        ' The same tracker instance handed to SaveSubscriberGroupMembershipAsync comes back here
        ' as UserState.
        Dim tracker As TrackerList(Of SubscriberGroupWrapper) = e.UserState

        If e.Error IsNot Nothing Then
            MessageBox.Show(String.Format("Unable to add customer to subscriber group {0}.  lorlaVel service is not available. {1}", _
                                  tracker.List(tracker.Index), _
                                  e.Error.Message), _
                                  "lorlaVel POS Connector", _
                                  MessageBoxButtons.OK, _
                                  MessageBoxIcon.Exclamation)
        ElseIf e.Result Is Nothing Then
            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat("Unable to add customer to subscriber group {0}.", tracker.List(tracker.Index))
            For Each p As ProblemReport In e.problems
                sb.AppendLine()
                sb.AppendFormat("Problem: {0} ({1}).", p.Message, p.Number)
            Next

            MessageBox.Show(sb.ToString(), _
                  "lorlaVel POS Connector", _
                  MessageBoxButtons.OK, _
                  MessageBoxIcon.Exclamation)
        Else
            ' Adds the saved membership to the held customer's array. With 2 memberships idx is 2,
            ' the array grows to 3 and slot 2 gets the new one, so callers see the join without a
            ' reload.
            e.Result.SubscriberGroup = tracker.List(tracker.Index).Group
            Dim idx As Object
            idx = _customer.GroupMemberships.GetLength(0)
            System.Array.Resize(_customer.GroupMemberships, idx + 1)
            _customer.GroupMemberships(idx) = e.Result
        End If

        tracker.Index += 1

        If tracker.Index < tracker.List.Count Then
            SaveGroupMembership(tracker)
        Else
            HideProgressBar.Invoke()
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Matches only by group Id, with a linear scan of the memberships.
    ''' </summary>
    Private Function IsGroupInMembershipList(ByVal group As SubscriberGroup, ByVal groupList As List(Of SubscriberGroupMembership))
        For Each membership In groupList
            If group.Id = membership.SubscriberGroupId Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The new customer gets only a UTC creation time, the signup source and the address. The
    ''' completion handler reloads it by Id before the group joins.
    ''' </summary>
    Private Sub CreateEmailCustomer(ByVal emailAddress As String)
        UpdateProgressBar.Invoke(String.Format("Creating new customer for {0}", emailAddress))
        Dim cust As New Customer

        cust.Created = Date.UtcNow
        cust.SignupSource = SignupPoints.EmailAutoRegistration
        cust.EmailAddress = emailAddress

        With HookUtils.GetOrderProcessingWebService
            AddHandler .SaveCustomerCompleted, AddressOf CreateEmailCustomerComplete
            .SaveCustomerAsync(cust, False, False)
        End With
    End Sub

    Private Sub CreateEmailCustomerComplete(ByVal sender As Object, ByVal e As SaveCustomerCompletedEventArgs)
        If e.Cancelled Then
            HideProgressBar.Invoke()
            SetSaveButtonState()
            Return
        End If

        If e.Error IsNot Nothing Then
            MessageBox.Show(String.Format("Unable to save customer {0}.  lorlaVel service is not available. {1}", _
                                          GetControlText.Invoke(txtEmailAddress), _
                                          e.Error.Message), _
                                           "lorlaVel POS Connector", _
                                           MessageBoxButtons.OK, _
                                           MessageBoxIcon.Exclamation)
            SetSaveButtonState()
            HideProgressBar.Invoke()

            Return
        End If

        If e.Result Is Nothing Then
            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat("Unable to save customer {0}.", GetControlText.Invoke(txtEmailAddress))

            For Each p As ProblemReport In e.problems
                sb.AppendLine()
                sb.AppendFormat("Problem: {0} ({1}).", p.Message, p.Number)
            Next

            MessageBox.Show(sb.ToString(), _
                "lorlaVel POS Connector", _
                 MessageBoxButtons.OK, _
                 MessageBoxIcon.Exclamation)

            HideProgressBar.Invoke()
            SetSaveButtonState()
            Return
        End If

        LoadExistingCustomer(e.Result)
    End Sub


#End Region

#Region "Cross Thread Delegates and Implementation"

#Region "ShowProgressBar"
    ''' <summary>
    ''' Each wrapper below works the same way: it returns early if the form or control is disposed,
    ''' and off the UI thread it calls itself again through Invoke, which blocks until the UI thread
    ''' has run it.
    ''' </summary>
    Public Delegate Sub ShowProgressBarDelegate(ByVal msg As String)
    Private ShowProgressBar As New ShowProgressBarDelegate(AddressOf ShowProgressBarImpl)

    Private Sub ShowProgressBarImpl(ByVal msg As String)
        If Me.Disposing Or Me.IsDisposed Then Return

        If Me.InvokeRequired Then
            Me.Invoke(ShowProgressBar, msg)

            Return
        End If

        progbarStatus.Visible = True
        progbarStatus.Enabled = True
        lblStatus.Text = msg
        lblStatus.Visible = True
    End Sub
#End Region

#Region "HideProgressBar"

    Public Delegate Sub HideProgressBarDelegate()
    Private HideProgressBar As New HideProgressBarDelegate(AddressOf HideProgressBarImpl)

    Private Sub HideProgressBarImpl()
        If Me.Disposing Or Me.IsDisposed Then Return

        If Me.InvokeRequired Then
            Me.Invoke(HideProgressBar)

            Return
        End If

        progbarStatus.Visible = False
        progbarStatus.Enabled = False
        lblStatus.Text = ""
        lblStatus.Visible = False
    End Sub
#End Region

#Region "UpdateProgressBar"

    Public Delegate Sub UpdateProgressBarDelegate(ByVal msg As String)
    Private UpdateProgressBar As New UpdateProgressBarDelegate(AddressOf UpdateProgressBarImpl)

    Private Sub UpdateProgressBarImpl(ByVal msg As String)
        If Me.Disposing Or Me.IsDisposed Then Return

        If Me.InvokeRequired Then
            Me.Invoke(UpdateProgressBar, msg)
            Return
        Else
            lblStatus.Text = msg
        End If
    End Sub

#End Region

#Region "PopulateGroupList"

    Public Delegate Sub PopulateGroupListDelegate()
    Private PopulateGroupList As New PopulateGroupListDelegate(AddressOf PopulateGroupListImpl)

#End Region

#Region "GetControlText"

    Public Delegate Function GetControlTextDelegate(ByVal ctl As Control) As String
    Private GetControlText As New GetControlTextDelegate(AddressOf GetControlTextImpl)

    ''' <summary>
    ''' A disposed control gives an empty string, which then fails the address pattern and leaves
    ''' Save disabled.
    ''' </summary>
    Private Function GetControlTextImpl(ByVal ctl As Control) As String
        If ctl.IsDisposed Or ctl.Disposing Then Return ""

        If ctl.InvokeRequired Then
            Return ctl.Invoke(GetControlText, ctl)

        End If

        Return ctl.Text
    End Function

#End Region

#Region "GetCheckedListBoxItems"

    Public Delegate Function GetCheckedListBoxItemsDelegate(ByVal lb As CheckedListBox) As CheckedListBox.CheckedItemCollection
    Private GetCheckedListBoxItems As New GetCheckedListBoxItemsDelegate(AddressOf GetCheckedListBoxItemsImpl)

    Private Function GetCheckedListBoxItemsImpl(ByVal lb As CheckedListBox) As CheckedListBox.CheckedItemCollection
        ' Gives Nothing for a disposed list, which callers that loop over the result do not check
        ' for.
        If lb.IsDisposed Or lb.Disposing Then Return Nothing

        If lb.InvokeRequired Then
            Return lb.Invoke(GetCheckedListBoxItems, lb)
        End If

        Return lb.CheckedItems
    End Function

#End Region

#Region "GroupsToJoin"

    Private Function GroupsToJoin() As List(Of Integer)
        ' Capacity is preset to the checked count; the Ids follow the order the checked items come
        ' in.
        Dim joins As New List(Of Integer)(GetCheckedListBoxItems.Invoke(clbGroups).Count)

        For Each checkedGroup As SubscriberGroupWrapper In GetCheckedListBoxItems.Invoke(clbGroups)
            joins.Add(checkedGroup.Group.Id)
        Next

        Return joins
    End Function

#End Region

#Region "SetControlState"

    Public Delegate Sub SetControlStateDelegate(ByVal ctl As Control, ByVal value As Boolean)
    Private SetControlState As New SetControlStateDelegate(AddressOf SetControlStateImpl)

    Private Sub SetControlStateImpl(ByVal ctl As Control, ByVal value As Boolean)

        If ctl.IsDisposed Or ctl.Disposing Then Return

        If ctl.InvokeRequired Then
            ctl.Invoke(SetControlState, ctl, value)
            Return
        End If

        ctl.Enabled = value
    End Sub

#End Region

#Region "SetSaveButtonState"

    Private Sub SetSaveButtonState()


        SetControlState.Invoke(btnSave, Regex.IsMatch(GetControlText.Invoke(txtEmailAddress), "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$"))
    End Sub



#End Region


#Region "Quick-Set Section"

    ''' <summary>
    ''' Zero-based page shown and total page count for the quick-set buttons, five settings entries
    ''' per page.
    ''' </summary>
    Private _qsbPageCurrent As Integer
    Private _qsbPageCount As Integer
    Private btnQuickSet() As Button

    Private Sub btnQuickSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadQuickSetCustomer(DirectCast(sender, Button).Tag)

    End Sub
    'helper function to load page of quick-set buttons
    Private Sub LoadQuickSetPage()
        Dim PageCurrIndex As Integer

        For i As Integer = 0 To 4
            ' Page p shows entries 5p to 5p+4. With 7 entries, page 1 shows entries 5 and 6 on
            ' buttons 0 and 1, and buttons 2 to 4 are hidden.
            PageCurrIndex = _qsbPageCurrent * 5 + i   'button index for current page

            If PageCurrIndex >= ConnectorSettings.Current.CustomerQuickSetButtons.Count Then
                btnQuickSet(i).Visible = False
                Continue For
            End If

            btnQuickSet(i).Visible = True
            ' Each settings entry is a serialized string. The text becomes the caption and the
            ' account number goes into Tag, which btnQuickSet_Click passes to
            ' LoadQuickSetCustomer.
            Dim btnSetting As QuickSetButton = QuickSetButton.Deserialize(ConnectorSettings.Current.CustomerQuickSetButtons(PageCurrIndex))
            btnQuickSet(i).Text = btnSetting.ButtonText
            btnQuickSet(i).Tag = btnSetting.AccountNumber

        Next

    End Sub

    Private Sub InitializeQuickSetButtons()
        ' Rounds up: 7 entries give 7 \ 5 = 1 plus one for the remainder, so 2 pages; 10 give
        ' exactly 2; 0 give 0.
        _qsbPageCount = ConnectorSettings.Current.CustomerQuickSetButtons.Count \ 5        '(# of quick-set buttons) \ 5 = [# of quick-set pages]
        If ConnectorSettings.Current.CustomerQuickSetButtons.Count Mod 5 > 0 Then _qsbPageCount += 1

        Me.btnQuickSet = New Button() {New Button, New Button, New Button, New Button, New Button}

        For i As Integer = 0 To 4
            btnQuickSet(i) = New Button
            btnQuickSet(i).Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            btnQuickSet(i).Visible = False
            ' Buttons are stacked 40 pixels apart, from y 56 for the first to y 216 for the fifth.
            btnQuickSet(i).Location = New System.Drawing.Point(12, 56 + i * 40)
            btnQuickSet(i).Name = "btnQuickSet" & i.ToString
            btnQuickSet(i).Size = New System.Drawing.Size(117, 34)
            btnQuickSet(i).TabIndex = 1 + i
            btnQuickSet(i).UseVisualStyleBackColor = True

            ' All five buttons share one Click handler, which reads the account number from the
            ' sender's Tag.
            AddHandler btnQuickSet(i).Click, AddressOf btnQuickSet_Click
            pnlQuickSet.Controls.Add(btnQuickSet(i))
        Next

        ' With no entries a single disabled placeholder is shown, and no page is loaded.
        If _qsbPageCount = 0 Then

            btnQuickSet(0).Visible = True
            btnQuickSet(0).Enabled = False
            btnQuickSet(0).Text = "Quick-Set"

            Return
        End If

        ' The More button appears only when there is a second page to turn to.
        If _qsbPageCount > 1 Then
            btnQuickSetMore.Visible = True
        End If

        _qsbPageCurrent = 0
        LoadQuickSetPage()
    End Sub

    Private Sub btnQuickSetMore_Click(sender As System.Object, e As System.EventArgs) Handles btnQuickSetMore.Click

        ' Wraps around: with 2 pages the index goes 0, 1, 0.
        _qsbPageCurrent += 1

        If _qsbPageCurrent = _qsbPageCount Then
            _qsbPageCurrent = 0
        End If

        LoadQuickSetPage()

    End Sub
#End Region


#End Region
    ''' <summary>
    ''' _customer is both input and output: a caller may set it before showing the form, and after
    ''' an OK close it holds the customer that was registered, chosen or updated.
    ''' </summary>
    Dim _autoDisplay As Boolean, _customer As Customer
    ''' <summary>
    ''' Set only by the Skip button, so it stays False on every other close.
    ''' </summary>
    Private _skip As Boolean = False
    ''' <summary>
    ''' Entity set passed to the register and load calls, so each path returns the customer with the
    ''' same related data, group memberships included, which UpdateGroups reads.
    ''' </summary>
    Const loadCustomerEntities As CustomerEntities = CType(38368, CustomerEntities)
End Class
End Namespace
