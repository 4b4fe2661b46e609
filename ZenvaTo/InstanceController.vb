Imports System.Threading

''' <summary>
''' Class : Instance controller
''' Description : avoids multiple applications running at the same time
''' Function : AlreadyExists - used to check if the instance exists before creating a new instance
''' </summary>
''' <remarks></remarks>
Public Class InstanceController

#Region " Declarations "
    Private _mutex As System.Threading.Mutex
    Private _mutexWasCreated As Boolean = False
#End Region

#Region " Properties "

    Public Function AlreadyExists() As Boolean
        Return _mutexWasCreated = False
    End Function

#End Region

#Region " Constructors "

    Public Sub New()
        ' The first process creates and owns the named mutex; later processes get createdNew
        ' False, so AlreadyExists returns True.
        _mutex = New Mutex(True, "ZENVATO_INSTANCE", _mutexWasCreated)
    End Sub

#End Region

#Region " Destructor "

#End Region

#Region " Methods "

    Public Sub Dispose()
        ' Only the creating instance releases the mutex, and it must do so on the creating
        ' thread; the flag is cleared first so a repeated Dispose releases nothing.
        If _mutexWasCreated Then
            _mutexWasCreated = False
            _mutex.ReleaseMutex()
        End If
    End Sub

#End Region

End Class
