Imports LorlaVel.POSConnector.Core
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.Base.Utilities
Imports LorlaVel.VSFramework.Logging
Imports LorlaVel.VSFramework.OrderProcessing
Imports System.Text
Imports System.IO
Imports System.Web
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.ComponentModel
Imports System.Reflection

Namespace LorlaVel.RMSHooks

''' <summary>
''' Builds the status panel HTML from the client parameters pushed in by SetClientParameter and from
''' the loaded loyalty customer, laid out by the shared metadata file.
''' </summary>
Public Class GARLAVEXStatusWindowImpl
	Inherits BaseHookImpl

	Public Const XmlNamespace As String = "http://www.statuswindow.example/2005/1/StatusWindow"

	Private Const MetaDataFile As String = "StatusMetaData.xml"
	Private Const LogoFile As String = "companylogo.gif"
	''' <summary>
	''' Shared by all instances and read only once per process, so edits to the metadata file need a
	''' restart; if deserialization yields Nothing, it is retried on the next call.
	''' </summary>
	Private Shared metadata As StatusMetaData = Nothing

	Private Const INTERFACESAFE_FOR_UNTRUSTED_CALLER As Integer = 1
	Private Const INTERFACESAFE_FOR_UNTRUSTED_DATA As Integer = 2
	Private Const S_OK As Integer = 0

	Private Sub ReadMetaData()
		If GARLAVEXStatusWindowImpl.metadata Is Nothing Then
			' The metadata file is expected next to the executing assembly, not in the working
			' directory.
			Dim metaDataPath As String = Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location), MetaDataFile)
			metadata = XmlUtility.Deserialize(Of StatusMetaData)(metaDataPath)
		End If
	End Sub

	Private ReadOnly _blankRMSDate As DateTime = New DateTime(1940, 1, 1)
	Private _customerId As Integer
	Public Property CustomerId() As Integer
		Get
			Return _customerId
		End Get
		Set(ByVal value As Integer)
			_customerId = value
			' Zero, or an id different from the transaction's loaded customer, clears the loaded
			' customer together with its shipping price and address, so none of them carries over
			' to another customer.
			If _customerId = 0 OrElse _customerId <> GetTransInfo.RMSCustomerId Then
				'the customer selected in Enterprise is not the loaded customer from the transaction
				'unload him
				GetTransInfo.LoadedCustomer = Nothing
				GetTransInfo.RMSCustomerId = Nothing
				GetTransInfo.ShippingPrice = Nothing
				GetTransInfo.ShippingAddress = Nothing
			End If
		End Set
	End Property

	Dim labels() As String
	Dim values() As Object
	Dim formats() As String
	Dim classNames() As String

	Private quantity As Decimal
	Private storeName As String
	Private registerNumber As Integer
	Private cashier As String
	Private customText1, customText2, customText3, customText4, customText5 As Object
	Private customNumber1, customNumber2, customNumber3, customNumber4, customNumber5 As Object
	Private customDate1, customDate2, customDate3, customDate4, customDate5 As Object

	Public Sub SetClientParameter(ByVal parameterName As String, ByVal parameterValue As Object)
		Try
			Dim qty As Decimal
			Dim registerNum As Integer
			' A null name, a bad value or an unknown name never throws out of here; the catch
			' below swallows the error and the field keeps its previous value.
			Select Case parameterName.ToLower
				' The parameter is totalqty, while the metadata reads it back as
				' Client.TotalQuantity.
				Case "totalqty"
					' An unparsable quantity leaves the previous quantity in place.
					If Decimal.TryParse(parameterValue.ToString, qty) Then
						If qty <> Me.quantity Then
							Me.quantity = qty
						End If
					End If
				Case "storename"
					If (storeName <> parameterValue) Then
						storeName = CType(parameterValue, String)
					End If
				Case "registernumber"
					' A non-numeric value throws here and is swallowed, leaving registerNumber
					' unchanged.
					registerNum = Integer.Parse(parameterValue.ToString)
					If registerNum <> registerNumber Then
						registerNumber = registerNum
					End If
				Case "cashiername"
					If (cashier <> parameterValue) Then
						cashier = CType(parameterValue, String)
					End If
				Case "customtext1"
					If (customText1 <> parameterValue) Then
						customText1 = parameterValue
					End If
				Case "customtext2"
					If (customText2 <> parameterValue) Then
						customText2 = parameterValue
					End If
				Case "customtext3"
					If (customText3 <> parameterValue) Then
						customText3 = parameterValue
					End If
				Case "customtext4"
					If (customText4 <> parameterValue) Then
						customText4 = parameterValue
					End If
				Case "customtext5"
					If (customText5 <> parameterValue) Then
						customText5 = parameterValue
					End If
				Case "customnumber1"
					If (customNumber1 <> parameterValue) Then
						customNumber1 = parameterValue
					End If
				Case "customnumber2"
					If (customNumber2 <> parameterValue) Then
						customNumber2 = parameterValue
					End If
				Case "customnumber3"
					If (customNumber3 <> parameterValue) Then
						customNumber3 = parameterValue
					End If
				Case "customnumber4"
					If (customNumber4 <> parameterValue) Then
						customNumber4 = parameterValue
					End If
				Case "customnumber5"
					If (customNumber5 <> parameterValue) Then
						customNumber5 = parameterValue
					End If
				Case "customdate1"
					'RMS sends a blank date as 1/1/1940. convert that to null for display
					If (customDate1 <> parameterValue) Then
						' Both 1/1/1940 and the SQL minimum date (1/1/1753) count as blank; a
						' value that cannot be compared to a date throws and is swallowed.
						If parameterValue = _blankRMSDate OrElse parameterValue = SqlTypes.SqlDateTime.MinValue.Value Then
							customDate1 = Nothing
						Else
							customDate1 = parameterValue
						End If
					End If
				Case "customdate2"
					'RMS sends a blank date as 1/1/1940. convert that to null for display
					If (customDate2 <> parameterValue) Then
						If parameterValue = _blankRMSDate OrElse parameterValue = SqlTypes.SqlDateTime.MinValue.Value Then
							customDate2 = Nothing
						Else
							customDate2 = parameterValue
						End If
					End If
				Case "customdate3"
					'RMS sends a blank date as 1/1/1940. convert that to null for display
					If (customDate3 <> parameterValue) Then
						If parameterValue = _blankRMSDate OrElse parameterValue = SqlTypes.SqlDateTime.MinValue.Value Then
							customDate3 = Nothing
						Else
							customDate3 = parameterValue
						End If
					End If
				Case "customdate4"
					'RMS sends a blank date as 1/1/1940. convert that to null for display
					If (customDate4 <> parameterValue) Then
						If parameterValue = _blankRMSDate OrElse parameterValue = SqlTypes.SqlDateTime.MinValue.Value Then
							customDate4 = Nothing
						Else
							customDate4 = parameterValue
						End If
					End If
				Case "customdate5"
					'RMS sends a blank date as 1/1/1940. convert that to null for display
					If (customDate5 <> parameterValue) Then
						If parameterValue = _blankRMSDate OrElse parameterValue = SqlTypes.SqlDateTime.MinValue.Value Then
							customDate5 = Nothing
						Else
							customDate5 = parameterValue
						End If
					End If
			End Select
		Catch
			'Dont report invalid parameters
		End Try
	End Sub

	<DebuggerStepThrough()> _
	Private Function GetLogoUrl() As String
		'Logo file is stored in the common application data folder - lorlaVel\POSConnector\companylogo.gif
		Dim applicationData As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
		Dim logoFullPath As String = Path.Combine(Path.Combine(Path.Combine(applicationData, "lorlaVel"), "POSConnector"), LogoFile)
		If (File.Exists(logoFullPath)) Then
			Return logoFullPath
		Else
			Return Nothing
		End If
	End Function

	<DebuggerStepThrough()> _
	Public Function GetStatusHTML() As String
		Dim output As String = ""
		Dim sb As New StringBuilder

		' With loyalty processing off, this returns before the metadata is read or the customer is
		' looked at.
		If POSConnector.RMS.Configuration.RMSConnectorSettings.Current.NoLoyaltyProcessing Then
			output = "<div class='localcustomer'>lorlaVel loyalty processing is currently disabled.<p>To use lorlaVel loyalty processing, enable processing via the 'View Customer' dialog.</div>"
			Return output
		End If

		' A local customer id with no loyalty customer loaded gets a prompt instead of the grid,
		' unless the header is blank.
		If (Not GetTransInfo().BlankHeader AndAlso GetTransInfo().LoadedCustomer Is Nothing AndAlso _customerId <> 0) Then
			output = "<div class='localcustomer'>You have selected a local Microsoft Dynamics RMS customer.<p>To use lorlaVel, select the customer using the lorlaVel 'Find Customer' button.</div>"
			Return output
		End If

		Dim logoUrl As String = GetLogoUrl()
		Try
			ReadMetaData()
			PopulateFields()

			'Don't encode the title, since we may want to bold/underline it and lorlaVel won't filter HTML
			Dim title As String = GetProperty(metadata.Title.PropertyName)
			If Not String.IsNullOrEmpty(title) Then sb.AppendFormat("<div class=""title"">{0}</div>", title)

			If logoUrl IsNot Nothing Then
				' An outer one-row table holds the grid and the logo cell side by side; it is only
				' built when the logo file exists.
				sb.Append("<table cellpadding=""0"" cellspacing=""0"" padding=""0"" style=""width:100%"">")
				sb.Append("<tr>")
				sb.Append("<td>")
			End If

			'Create a table for the status window
			sb.Append("<table width=""100%"" height=""122"" border=""0"" cellpadding=""0"" cellspacing=""0"">")
			' Three label/value column pairs of 12% and 21%.
			sb.Append("<col width=""12%""/><col width=""21%"" /><col width=""12%""/><col width=""21%"" /><col width=""12%""/><col width=""21%"" />")
			' The loop index is the row; row r shows fields r, r+6 and r+12, so row 2 shows fields
			' 2, 8 and 14, and fields 12 to 17 form the loyalty column.
			For row As Integer = 0 To 5
				sb.Append("<tr>")

				'1 Row will have 3 columns, each with a label spanning 2 cells
				sb.AppendFormat("<td class=""labelCell"">{0}</td><td class=""{2}"">{1}</td>", EncodeText(labels(row)), EncodeText(GetFormattedValue(row)), HttpUtility.HtmlAttributeEncode(classNames(row)))
				sb.AppendFormat("<td class=""labelCell"">{0}</td><td class=""{2}"">{1}</td>", EncodeText(labels(row + 6)), EncodeText(GetFormattedValue(row + 6)), HttpUtility.HtmlAttributeEncode(classNames(row + 6)))
				sb.AppendFormat("<td class=""labelCell"">{0}</td><td class=""{2}"">{1}</td>", EncodeText(labels(row + 12)), EncodeText(GetFormattedValue(row + 12)), HttpUtility.HtmlAttributeEncode(classNames(row + 12)))
				sb.Append("</tr>")
			Next
			sb.Append("</table>")

			If logoUrl IsNot Nothing Then
				sb.Append("</td>")
				'print the logo in a centered cell
				sb.Append("<td style=""width:160px"" align=""center"" valign=""middle"">")
				' logoUrl is a local file path under the common application data folder, not a web
				' address.
				sb.AppendFormat("<img border=""0"" width=""150"" src=""{0}"" />", logoUrl)
				sb.Append("</td>")
				sb.Append("</tr></table>")
			End If

			output = sb.ToString()
		Catch ex As Exception
			' Any failure discards the partial HTML and shows the not-available message instead.
			Logger.LogException(LogCategory.Error, ex, "StatusWindowBuilder.GetStatusHTML")
			output = "<div class='notavailable'>Status window is not available at this time.</div>"
		End Try

		Return output
	End Function

	Private Function GetFormattedValue(ByVal fieldId As Integer) As String
		' A missing value comes back as Nothing, which EncodeText turns into a non-breaking space.
		If Me.values(fieldId) Is Nothing Then Return Nothing
		Dim format As String = Me.formats(fieldId)
		If Not String.IsNullOrEmpty(format) Then
			' Format is a composite format string applied to the raw value, e.g. "{0:N2}" turns
			' 1234.5 into "1,234.50" under a culture that groups with commas.
			Return String.Format(format, Me.values(fieldId))
		Else
			Return Me.values(fieldId).ToString()
		End If
	End Function

	Private Function EncodeText(ByVal text As String) As String
		' Empty text becomes a non-breaking space so the cell is never empty.
		If String.IsNullOrEmpty(text) Then Return "&nbsp;"
		Return HttpUtility.HtmlEncode(text)
	End Function

	Private Sub PopulateFields()
		' ReDim(18) gives 19 slots, 0 to 18; the grid reads only 0 to 17.
		ReDim labels(18)
		ReDim Me.values(18)
		ReDim formats(18)
		ReDim classNames(18)

		For ctr As Integer = 0 To 11
			classNames(ctr) = "dataCell"
		Next

		For ctr As Integer = 12 To 17
			classNames(ctr) = "loyaltyDataCell"
		Next

		If metadata IsNot Nothing Then

			Dim metaDataCssClass As String
			'From the metadata file, determine the labels
			For Each field As FieldMetaData In metadata.FieldMetaDataArray
				Dim fieldId As Integer = field.FieldId
				' Ids above 17 have no grid cell and are skipped; a negative id throws and ends in
				' the not-available message.
				If fieldId > 17 Then Continue For
				labels(fieldId) = field.Label.ToString

				'Metadata lets you define CssClass in the XML file, but you can
				'override that in code.  This code lets you hook into that process
				'without needing to change the metadata file.
				If Not String.IsNullOrEmpty(field.CssClass) Then classNames(fieldId) = field.CssClass
				metaDataCssClass = GetCssClass(field.PropertyName)
				'bugbug: metadata does not provide a good way to specify an override
				'css class  we need to have metadata with empty cssclass in any case,
				'even though this code may overwrite it.
				If Not String.IsNullOrEmpty(metaDataCssClass) Then classNames(fieldId) = metaDataCssClass

				formats(fieldId) = field.Format

				'From the metadata file, determine the corresponding values
				Dim value As Object = GetProperty(field.PropertyName)
				' Fields without a metadata entry or with a Nothing value stay Nothing and render
				' as blank cells.
				If value IsNot Nothing Then
					If TypeOf (value) Is Boolean Then
						'Status Window does not accept Boolean values
						Me.values(fieldId) = IIf(value = True, "Yes", "No")
					Else
						Me.values(fieldId) = value
					End If
				End If
			Next
		End If
	End Sub

	Private Function GetProperty(ByVal propertyName As String) As Object
		Dim value As Object = Nothing

		'get the value corresponding to propertyName from invoice or customer

		'the invoice remains in sync with TransactionInfo, the customer is in sync
		'with LoadedCustomer

		Dim chunks() As String = propertyName.Split("."c)
		' Property names must be Entity.Name; a name without a dot throws on chunks(1). Client
		' names match case-insensitively, entity names and Customer property names exactly.
		Select Case chunks(0)
			Case "Client"
				Select Case chunks(1).ToLower
					Case "totalquantity"
						Return quantity
					Case "storename"
						Return storeName
					Case "registernumber"
						Return registerNumber
					Case "cashiername"
						Return cashier
					Case "customtext1"
						Return customText1
					Case "customtext2"
						Return customText2
					Case "customtext3"
						Return customText3
					Case "customtext4"
						Return customText4
					Case "customtext5"
						Return customText5
					Case "customnumber1"
						Return customNumber1
					Case "customnumber2"
						Return customNumber2
					Case "customnumber3"
						Return customNumber3
					Case "customnumber4"
						Return customNumber4
					Case "customnumber5"
						Return customNumber5
					Case "customdate1"
						Return customDate1
					Case "customdate2"
						Return customDate2
					Case "customdate3"
						Return customDate3
					Case "customdate4"
						Return customDate4
					Case "customdate5"
						Return customDate5
					Case "tenders"
						'if the user has tendered a gift card and/or loyalty
						'find out using an invoice-specific flag so will not show when cancel
						If GetTransInfo.GiftCardTender Then
							If GetTransInfo.LoyaltyTender Then
								' Both tender flags set give "Gift Card, Loyalty"; neither gives
								' an empty string.
								Return "Gift Card, Loyalty"
							Else
								Return "Gift Card"
							End If
						ElseIf GetTransInfo.LoyaltyTender Then
							Return "Loyalty"
						Else
							Return ""
						End If

					Case Else
						Return "<Unknown Property>"
				End Select

			Case "Customer"
				'bugbug: allowing customer specific properties when no customer loaded
				'is dangerous because they could be loading a customer that they shouldn't
				'be able to see, however, considering that FindCustomer is invoked before
				'any "active" processing happens, it seems safe enough

				'So if a previous customer looked up is not relevant, then zero values out the
				'user selected customer id as 1st search criteria for getting data
				If _customerId = 0 Then Return ""

				Dim cust As Customer = GetTransInfo.LoadedCustomer

				'if there is no cust object, then they clearly didnt look one up. Like, in
				'a non loyalty mode cashier login
				If cust Is Nothing Then Return ""

				' Any public Customer property with the requested name is returned here, so the
				' cases below are only reached for names Customer does not have as properties.
				Dim customerProperty As PropertyInfo = cust.GetType.GetProperty(chunks(1))
				If customerProperty IsNot Nothing Then Return customerProperty.GetGetMethod(True).Invoke(GetTransInfo.LoadedCustomer, New Object(-1) {})

				'the above code handles the simple case, but we want to handle stuff like
				'adding Yes/No for boolean values and handle the lists

				Select Case chunks(1)
					Case "Name"
						Return CustomerUtility.GetFullCustomerName(GetTransInfo.LoadedCustomer)
					Case "ActiveClubMemberships"
						Dim sb As New Text.StringBuilder
						For Each m As ClubMembership In GetTransInfo.LoadedCustomer.ClubMemberships
							sb.Append(m.Club.Name)
							' Memberships that are not active still appear, followed by their
							' status in parentheses.
							If m.Status <> ClubMembership.MembershipStatus.Active Then sb.AppendFormat(" ({0})", m.Status)
							sb.Append(", ")
						Next
						' Drops the trailing ", "; an empty list gives an empty string.
						If sb.Length >= 2 Then sb.Length -= 2
						Return sb.ToString
					Case "ActiveLoyaltyMemberships"
						Dim sb As New Text.StringBuilder
						For Each m As LoyaltyProgramMembership In GetTransInfo.LoadedCustomer.ProgramMemberships
							sb.AppendFormat("{0}, ", m.LoyaltyProgram.Name)
						Next
						If sb.Length >= 2 Then sb.Length -= 2
						Return sb.ToString
					Case "ActiveGroupMemberships"
						Dim sb As New Text.StringBuilder
						For Each m As SubscriberGroupMembership In GetTransInfo.LoadedCustomer.GroupMemberships
							sb.AppendFormat("{0}, ", m.SubscriberGroup.Name)
						Next
						If sb.Length >= 2 Then sb.Length -= 2
						Return sb.ToString
					Case Else
						Return "<Unknown Property>"
				End Select

			Case Else
				Return "<Unknown Entity>"
		End Select
	End Function

	Private Function GetCssClass(ByVal propertyName As String) As String
		If propertyName.ToLower = "client.tenders" Then
			' Applied after the metadata CssClass, so "highlight" overrides it whenever any gift
			' card or loyalty tender is present.
			If GetTransInfo.LoyaltyTender OrElse GetTransInfo.GiftCardTender Then Return "highlight"
		End If
		Return Nothing
	End Function

End Class

End Namespace
