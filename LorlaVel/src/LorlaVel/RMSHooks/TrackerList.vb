' Pairs a generic list with an integer position that callers read and set separately.
Namespace LorlaVel.RMSHooks
Public Class TrackerList(Of T)
    ''' <summary>
    ''' Starts at zero and is never checked against the list's count.
    ''' </summary>
    Private _index As Int32
    ''' <summary>
    ''' Stays Nothing until List is assigned.
    ''' </summary>
    Private _list As List(Of T)

    Public Property Index() As Int32
        Get
            Return _index
        End Get
        Set(ByVal Value As Int32)
            _index = Value
        End Set
    End Property

    Public Property List() As List(Of T)
        Get
            Return _list
        End Get
        Set(ByVal Value As List(Of T))
            _list = Value
        End Set
    End Property
End Class
End Namespace
