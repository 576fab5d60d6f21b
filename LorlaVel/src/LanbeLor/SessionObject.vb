Imports EVT.RetailFramework.BusinessTypes

Namespace LanbeLor

    ''' <summary>
    ''' Data structure used to save session data
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class SessionObject

        ''' <summary>
        ''' Backing field for PosTransId; the setter stores any value unchanged, with no validation.
        ''' </summary>
        Private _posTransId As BusinessId

        'EVT Header Order Id after the transaction processing 
        Public Property PosTransId() As BusinessId
            Get
                Return _posTransId
            End Get
            Set(ByVal value As BusinessId)
                _posTransId = value
            End Set
        End Property

    End Class

End Namespace
