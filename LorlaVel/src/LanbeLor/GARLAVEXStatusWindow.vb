Imports System.Web
Imports System.Text
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports GARLAVEX.RetailFramework.BusinessTypes
Imports GARLAVEX.RetailFramework.Logging
Imports System.IO
Imports GARLAVEX.RetailFramework
Imports GARLAVEX.RetailFramework.Entities
Imports GARLAVEX.RetailFramework.Serialization

Namespace LanbeLor

<Guid("047324A4-A2AA-4CDE-B9CF-79B16E35B5E1"), ComVisible(True)> _
Public Class GARLAVEXStatusWindow
    Implements IObjectSafety

    Public Const XmlNamespace As String = "http://www.teldalix.com/2005/1/StatusWindow"
    Private Const MetaDataFile As String = "StatusMetaData.xml"
    Private Const LogoFile As String = "companylogo.gif"

    Private context As EventContext
    Private iCustomerId As Integer
    Private Const INTERFACESAFE_FOR_UNTRUSTED_CALLER As Integer = &H1
    Private Const INTERFACESAFE_FOR_UNTRUSTED_DATA As Integer = &H2
    Private Const S_OK As Integer = 0

    Private customer As Customer = Nothing
    Private labels As String()
    Private values As Object()
    Private formats As String()
    Private classNames As String()

    Private clientMetaData As Client = Nothing
    Private Shared metadata As StatusMetaData = Nothing

    Public Sub New()
        MyBase.New()
        clientMetaData = New Client
    End Sub

#Region "Public Methods"

    ''' <summary>
    ''' Reads the MetaDatafile
    ''' </summary>
    ''' <remarks>If the metadata is already loaded do nothing.</remarks>
    ''' <exception cref="System.Exception">Any exception deserializing file.</exception>
    Private Sub ReadMetaData()

        Dim rgMetadata As Object = Nothing
        Dim strPath As String

        If GARLAVEXStatusWindow.metadata Is Nothing Then
            strPath = IO.Path.Combine(MachineConfig.Current.ClientConfigPath, MetaDataFile)
            ' Try to read metadata in clients folder
            Try
                Serialize.ReadFile(strPath, rgMetadata, GetType(StatusMetaData))
                GARLAVEXStatusWindow.metadata = CType(rgMetadata, StatusMetaData)
            Catch
                ' If something happens, try to read metadata in common folder
                strPath = IO.Path.Combine(MachineConfig.Current.CommonConfigPath, MetaDataFile)
                Serialize.ReadFile(strPath, rgMetadata, GetType(StatusMetaData))
                GARLAVEXStatusWindow.metadata = CType(rgMetadata, StatusMetaData)
            End Try

        End If

    End Sub

    ''' <summary>
    '''  Set the current customer id.
    ''' </summary>
    ''' <value>Customer Identifier</value>
    Public Property CustomerId() As Integer
        Set(ByVal Value As Integer)
            Me.iCustomerId = Value
        End Set
        Get
            Return Me.iCustomerId
        End Get
    End Property

    ''' <summary>
    ''' Set a client parameter, such as total quantity.
    ''' </summary>
    ''' <remarks>Since the object is passed as a string all values are converted as string.</remarks>
    Public Sub SetClientParameter(ByVal parameterName As String, ByVal parameterValue As String)
        Try
            Dim iQty As Integer
            Dim regNum As Integer

            Select Case parameterName.ToLower
                Case "totalqty"
                    ' Most important parameter since will remove rolling numbers
                    iQty = Integer.Parse(parameterValue)
                    If iQty <> clientMetaData.TotalQuantity Then
                        clientMetaData.TotalQuantity = iQty
                    End If
                Case "storename"
                    If clientMetaData.StoreName <> parameterValue Then
                        clientMetaData.StoreName = parameterValue
                    End If
                Case "regnum"
                    regNum = Integer.Parse(parameterValue)
                    If regNum <> clientMetaData.RegisterNumber Then
                        clientMetaData.RegisterNumber = regNum
                    End If
                Case "cashiername"
                    If parameterValue <> clientMetaData.CashierName Then
                        clientMetaData.CashierName = parameterValue
                    End If
            End Select
        Catch
            ' do nothing
        End Try
    End Sub

    Private Function GetLogoUrl() As String
        Dim sLogoPath As String = IO.Path.Combine(MachineConfig.Current.ClientConfigPath, LogoFile)
        If IO.File.Exists(sLogoPath) Then
            Return sLogoPath
        End If

        sLogoPath = IO.Path.Combine(MachineConfig.Current.CommonConfigPath, LogoFile)
        If IO.File.Exists(sLogoPath) Then
            Return sLogoPath
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Get the latest status HTML. 
    ''' </summary>
    ''' <returns>Returns the HTML specified in the metadata on success, a pre-defined string in the case of an error or offline mode.</returns>
    Public Function GetStatusHTML() As String

        Dim htmlStatusWindow As String = ""
        Dim htmlDisplay As StringBuilder = New StringBuilder
        Dim LogoURL As String = GetLogoUrl()

        If MachineConfig.Current.HookOfflineMode Then
            If LogoURL IsNot Nothing Then
                htmlDisplay.Append("<table cellpadding=""0"" cellspacing=""0"" padding=""0"" style=""width:100%"">")
                htmlDisplay.Append("<tr>")
                htmlDisplay.Append("<td align=""left"">")
            End If

            htmlDisplay.Append("<div class='notavailable'>GARLAVEXRetail Status window is not available in offline mode.</div>")

            If LogoURL IsNot Nothing Then
                htmlDisplay.Append("</td>")
                htmlDisplay.Append("<td style=""width:160px"" align=""center"" valign=""middle"">")
                htmlDisplay.AppendFormat("<img border=""0"" width=""150"" src=""{0}"" />", LogoURL)
                htmlDisplay.Append("</td>")
                htmlDisplay.Append("</tr></table>")
            End If

            Return htmlDisplay.ToString()
        End If

        Try
            LoadEntities()
            ReadMetaData()
            PopulateFields()

            Dim title As String
            title = CType(GetProperty(Me.metadata.Title.PropertyName), String)

            If Not String.IsNullOrEmpty(title) Then
                htmlDisplay.AppendFormat("<div class=""title"">{0}</div>", HttpUtility.HtmlEncode(title))
            End If

            If LogoURL IsNot Nothing Then
                htmlDisplay.Append("<table cellpadding=""0"" cellspacing=""0"" padding=""0"" style=""width:100%"">")
                htmlDisplay.Append("<tr>")
                htmlDisplay.Append("<td>")
            End If

            htmlDisplay.Append("<table width=""100%"" height=""122"" border=""0"" cellpadding=""0"" cellspacing=""0"">")
            htmlDisplay.Append("<col width=""12%""/><col width=""21%"" /><col width=""12%""/><col width=""21%"" /><col width=""12%""/><col width=""21%"" />")

            For iRows As Integer = 0 To 5
                htmlDisplay.Append("<tr>")
                htmlDisplay.AppendFormat("<td class=""labelCell"">{0}</td><td class=""{2}"">{1}</td>", EncodeText(labels(iRows)), EncodeText(GetFormattedValue(iRows)), HttpUtility.HtmlAttributeEncode(classNames(iRows)))
                htmlDisplay.AppendFormat("<td class=""labelCell"">{0}</td><td class=""{2}"">{1}</td>", EncodeText(labels(iRows + 6)), EncodeText(GetFormattedValue(iRows + 6)), HttpUtility.HtmlAttributeEncode(classNames(iRows + 6)))
                htmlDisplay.AppendFormat("<td class=""labelCell"">{0}</td><td class=""{2}"">{1}</td>", EncodeText(labels(iRows + 12)), EncodeText(GetFormattedValue(iRows + 12)), HttpUtility.HtmlAttributeEncode(classNames(iRows + 12)))
                htmlDisplay.Append("</tr>")
            Next
            htmlDisplay.Append("</table>")

            If LogoURL IsNot Nothing Then

                htmlDisplay.Append("</td>")
                htmlDisplay.Append("<td style=""width:160px"" align=""center"" valign=""middle"">")
                htmlDisplay.AppendFormat("<img border=""0"" width=""150"" src=""{0}"" />", LogoURL)
                htmlDisplay.Append("</td>")
                htmlDisplay.Append("</tr></table>")
            End If

            htmlStatusWindow = htmlDisplay.ToString()
        Catch ex As Exception
            Logger.LogException(LogCategory.Transaction, ex, "StatusWindowBuilder.GetStatusHTML")
            htmlStatusWindow = "<div class='notavailable'>Status window is not available at this time.</div>"
        End Try
        Return htmlStatusWindow
    End Function
#End Region 'Public Methods

#Region "Private Data Members Access"
    ''' <summary>
    ''' Get the formatted value
    ''' </summary>
    ''' <param name="fieldId">Field Id. of the field to be fetched.</param>
    ''' <returns>Formatted value of the field, if format is specified. Otherwise returns the value. Returns null if data is not yet loaded.</returns>
    Private Function GetFormattedValue(ByVal fieldId As Integer) As String
        If Me.values(fieldId) Is Nothing Then
            Return Nothing
        End If

        If Not String.IsNullOrEmpty(Me.formats(fieldId)) Then
            Return String.Format(Me.formats(fieldId), Me.values(fieldId))
        End If

        Return Me.values(fieldId).ToString()
    End Function

    Private Function EncodeText(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then
            Return "&nbsp;"
        End If
        Return HttpUtility.HtmlEncode(text)
    End Function

    ''' <summary>
    ''' Populates the labels, values and formats w.r.t metadata.
    ''' </summary>
    ''' <remarks>If metadata is not loaded, only the defaults are set.</remarks>
    Private Sub PopulateFields()

        Me.labels = New String(18) {}
        Me.values = New Object(18) {}
        Me.formats = New String(18) {}
        Me.classNames = New String(18) {}

        For index As Integer = 0 To 17
            Me.classNames(index) = "dataCell"
        Next

        If metadata Is Nothing Then
            Exit Sub
        End If

        Dim iFieldId As Integer
        Dim Value As Object

        For Each field As FieldMetaData In GARLAVEXStatusWindow.metadata.FieldMetaDataArray
            iFieldId = field.FieldId
            If (iFieldId <= 17) Then

                labels(iFieldId) = field.Label.ToString()

                If Not String.IsNullOrEmpty(field.CssClass) Then
                    classNames(iFieldId) = field.CssClass
                End If

                formats(iFieldId) = field.Format

                Value = GetProperty(field.PropertyName)

                If Value IsNot Nothing Then
                    ' For boolean values use 'Yes', 'No' or else "True" and "False" will appear
                    If TypeOf Value Is Boolean Then
                        values(iFieldId) = IIf(Value = True, "Yes", "No")
                    Else
                        values(iFieldId) = Value
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gets the value of the specified property.
    ''' </summary>
    ''' <param name="propertyName">Name of the property to be fetched.</param>
    ''' <returns>Property Value.</returns>
    ''' <remarks>Wrapper around the EventContext's function.</remarks>
    Private Function GetProperty(ByRef propertyName As String) As Object
        Dim objReturn As Object = Nothing
        If propertyName IsNot Nothing Then
            objReturn = context.GetPropertyUnderlyingValue(propertyName)
        End If
        Return objReturn
    End Function

    ''' <summary>
    ''' Loads the entities associated with this object
    ''' </summary>
    Private Sub LoadEntities()

        Me.context = New EventContext
        ' pass client information
        Me.context.SetEntity(Me.clientMetaData)

        If Me.CustomerId <> 0 Then
            Try
                Me.customer = Entities.BusinessRegistry.Factory.CreateEntity(Of Customer)()
                If Me.customer.Load(New BusinessId(Me.CustomerId)) Then
                    Me.customer.LoadAssociations()
                    Me.context.SetEntity(Me.customer)
                End If
            Catch e As Exception
                Logger.LogError(LogCategory.Transaction, _
                               "StatusWindowBuilder.LoadEntities", _
                               "Error loading customer entity for CustomerId={0}.  Exception={1}", _
                               Me.CustomerId, e.Message)
            End Try

        End If

    End Sub

#End Region 'Data Access

#Region "IObjectSafety Interface Members"
    Public Function GetInterfaceSafetyOptions(ByRef riid As System.Guid, ByRef pdwSupportedOptions As Integer, ByRef pdwEnabledOptions As Integer) As Integer Implements IObjectSafety.GetInterfaceSafetyOptions

        ' These method gets called first thing -- Prototype is:

        ' HRESULT GetInterfaceSafetyOptions(
        '   REFIID riid,             // Interface whose safety level is requested
        '   DWORD* pdwSupportedOptions,   // Safety levels that this object supports
        '   DWORD* pdwEnabledOptions);    // Current safety level (can never exceed dwSupportedOptions)

        ' The container can expect this method to be called first. If it is not called first the container should succeed the first call to SetInterfaceSafetyOptions. 
        ' The container may call IObjectSafety::GetInterfaceSafetyOptions for any number of objects and any number of times. 
        ' The object method GetInterfaceSafetyOptions must make sure, however the call is made, to correctly report the currently supported safety levels on all interfaces.


        '     HRESULT GetInterfaceSafetyOptions(
        '         REFIID riid,
        '          [out] DWORD* pdwSupportedOptions,
        '          [out] DWORD* pdwEnabledOptions);
        '   
        '         riid 	identifies the interface of interest.
        '         pdwSupportedOptions 	pointer to a safety option mask. When the method returns, 
        '                       *pdwSupportedOptions contains the safety options flags that can be set for the object for this interface. The options can be one or more of the following flags:
        '               Flag    Value   Description 
        '               INTERFACESAFE_FOR_UNTRUSTED_CALLER    1   Supported if object can be called safely by untrusted callers on the current thread.
        '               INTERFACESAFE_FOR_UNTRUSTED_DATA    2   Supported if object can be called safely such that the parameters or return values can come from an untrusted source.
        '           
        '         pdwEnabledOptions  	pointer to a safety option mask consisting of the options in operation for the interface. When the method returns, the options set contains one or both of the flags described above.

        pdwSupportedOptions = INTERFACESAFE_FOR_UNTRUSTED_CALLER Or INTERFACESAFE_FOR_UNTRUSTED_DATA
        pdwEnabledOptions = INTERFACESAFE_FOR_UNTRUSTED_CALLER Or INTERFACESAFE_FOR_UNTRUSTED_DATA
        Return S_OK

    End Function

    Public Function SetInterfaceSafetyOptions(ByRef riid As System.Guid, ByVal dwOptionSetMask As Integer, ByVal dwEnabledOptions As Integer) As Integer Implements IObjectSafety.SetInterfaceSafetyOptions

        ' These method gets called second - Prototype is:

        ' HRESULT SetInterfaceSafetyOptions(
        '   REFIID riid, // Interface whose safety level is to be changed
        '   DWORD dwOptionSetMask,
        '   DWORD dwEnabledOptions);

        ' With IObjectSafety::SetInterfaceSafetyOptions, the object allows the container to indicate to the object that any code execution is either running in a default security context 
        ' or that the control can navigate to live data sources.
        ' This method follows a DWORD mask style model.
        ' Upon QueryInterface from the container for IID_IObjectSafety, the control should immediately set its safety level to allow for scripting and live data binding.
        ' This can be accomplished by having the control's constructor or FinalConstruct() method internally set the safety options to zero (0) 
        ' and simply allow the GetInterfaceSafetyOptions and SetInterfaceSafetyOptions functions to control access to them. 
        ' The first time the object is instantiated, IObjectSafety::GetInterfaceSafetyOptions will be called to check the safety level. 
        ' If SAFE_FOR_SCRIPTING and SAFE_FOR_INITIALIZING are supported for use in all security contexts, that value as a DWORD is returned. 
        ' The object can regard the dwEnabledOptions setting of INTERFACESAFE_FOR_UNTRUSTED_CALLER and INTERFACESAFE_FOR_UNTRUSTED_DATA, the value that was OR'ed together 
        ' and returned as a supported value by GetInterfaceSafetyOptions page as the maximum allowed safety level that the object is expected to support.

        '     HRESULT SetInterfaceSafetyOptions(
        '        REFIID riid, 
        '        DWORD dwOptionSetMask, 
        '        DWORD dwEnabledOptions); 
        '  
        '         riid 	identifies the interface of interest.
        '         dwOptionSetMask 	indicates the options flags that are to be applied to the object. The flag values may be any of those listed earlier.
        '         dwEnabledOptions 	indicates the values of the flags that are indicated in dwOptionSetMask. If the object was asked to change to a safety level for the interface in riid 
        '          that is lower than its current setting, the function returns S_FALSE (to indicate success, but not safe). If the object can safely change its setting for the interface in riid, the function returns S_OK.


        ' Indicates to the class that it can safely be initialized and scripted.
        Return S_OK

    End Function

#End Region

End Class
End Namespace
