''' <summary>
''' Holds a user's UserState. The State setter calls SetState, which stores the value that the
''' setter then assigns again, so reading State returns the last value set.
''' </summary>
Public Class User

    'variables
    Private _state As UserState
#Region " Object Provider "

#End Region

#Region " Event Handlers "
#End Region

#Region " Constructors "
#End Region

#Region " Destructor "
#End Region

#Region " Properties "

    Public Property State() As UserState
        Get
            Return _state
        End Get
        Set(ByVal Value As UserState)
            SetState(Value)
            _state = Value
        End Set
    End Property

#End Region

#Region " Methods "

    Private Sub SetState(ByVal State As UserState)
        _state = State
    End Sub


#End Region

End Class
