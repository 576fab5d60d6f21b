' Loads all POS buttons into a list when constructed and keeps that list in step with the
' database: each removal or addition is saved through the button's entity mapper first and then
' applied to the list. AddButton relies on the list's order to pick the next sequence number.
Imports GARLAVEX.RetailFramework
Imports GARLAVEX.RetailFramework.DB
Imports GARLAVEX.RetailFramework.Entities

Namespace LanbeLor

    Public Class ButtonConfiguration
        Private buttons As ArrayList

        Public Sub New()
            Dim button As POSButton
            button = New POSButton()

            ' SequenceNumber is passed as the ordering column, so AddButton can treat the last
            ' element as the highest number.
            buttons = DBEntityMapper.GetMapper(Of POSButton)().GetAll("SequenceNumber")
        End Sub

        Public Sub RemoveGARLAVEXButtons()
            Dim button As POSButton
            button = New POSButton()

            ' Walks a copy, since a deleted button leaves the list too.
            For Each btn As POSButton In buttons.ToArray()
                Dim cmd As String = btn.Command.Value.ToLower()

                ' Lower-casing makes both matches case-insensitive, so a command containing
                ' "EvtRetail" is also removed.
                If cmd.Contains("evtretail") Or cmd.Contains("lanbelor") Then
                    btn.EntityMapper.DeleteEntity(btn, False)
                    buttons.Remove(btn)
                End If
            Next

        End Sub

        Public Sub RemoveAllButtons()

            Dim button As POSButton
            button = New POSButton()

            For Each btn As POSButton In buttons
                btn.EntityMapper.DeleteEntity(btn, False)
            Next
            buttons.Clear()

        End Sub

        Public Sub AddButton(ByVal type As ButtonType, ByVal title As String, ByVal url As String, ByVal imagePath As String)
            Dim sequence As Integer = 0

            If buttons.Count > 0 Then
                ' Last number plus one: a final button at 7 gives 8, and an empty list gives 0.
                sequence = CType(buttons(buttons.Count - 1), POSButton).SequenceNumber + 1
            End If

            Dim button As POSButton = POSButton.CreatePOSButton(sequence, url, title, imagePath)
            button.ButtonType = type
            button.EntityMapper.Save(button)
            buttons.Add(button)
        End Sub

    End Class
End Namespace
