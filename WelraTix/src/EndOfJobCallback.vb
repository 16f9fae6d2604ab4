' Signals the end of a background job to whoever waits for it. CallCallback records an optional
' exception and runs the delegate, either directly on the calling thread or posted to a
' SynchronizationContext. It sets the AutoResetEvent in a Finally block, so WaitForEndOfJob is
' released even when a direct delegate throws. WaitForEndOfJob returns the recorded exception,
' Nothing on clean success, or a timeout exception that wraps whatever was recorded. PrevCallback
' lets callbacks be chained, and the public Param fields carry caller data to the delegate.
Imports System.Threading

Public Class EndOfJobCallback

    Public Delegate Sub CallbackDelegate(ByVal RetParam As Object, ByVal arg As EndOfJobCallback)

    Private m_SynchContx As SynchronizationContext
    Private m_CallBack As CallbackDelegate
    ''' <summary>
    ''' AutoResetEvent releases one waiter per Set and then resets. A second WaitForEndOfJob after a
    ''' single CallCallback blocks until its timeout.
    ''' </summary>
    Private m_WaitHandle As New AutoResetEvent(False)

    Public Param As Object
    Public param2 As Object
    Public param3 As Object

    Private m_WasException As Exception
    Public ReadOnly Property WasException As Exception
        Get
            Return m_WasException
        End Get
    End Property
    Private m_PrevCallback As EndOfJobCallback
    Public ReadOnly Property PrevCallback As EndOfJobCallback
        Get
            Return m_PrevCallback
        End Get
    End Property


    Public Sub New()

    End Sub
    Public Sub New(ByVal PrevCallback As EndOfJobCallback)
        m_PrevCallback = PrevCallback
    End Sub

    Public Sub New(ByVal cb As CallbackDelegate, ByVal SynchContx As SynchronizationContext)
        m_CallBack = cb
        m_SynchContx = SynchContx

    End Sub
    Public Sub New(ByVal PrevCallback As EndOfJobCallback, ByVal cb As CallbackDelegate)
        m_PrevCallback = PrevCallback
        m_CallBack = cb

    End Sub
    Public Sub New(ByVal PrevCallback As EndOfJobCallback, ByVal cb As CallbackDelegate, ByVal SynchContx As SynchronizationContext)
        m_PrevCallback = PrevCallback
        m_CallBack = cb
        m_SynchContx = SynchContx
    End Sub

    ''' <summary>
    ''' The timeout is in milliseconds, and Timeout.Infinite waits forever. The result is an
    ''' Exception to inspect, not one thrown. A timed-out wait still carries any exception recorded
    ''' so far as its InnerException.
    ''' </summary>
    Public Function WaitForEndOfJob(ByVal timeout As Integer, Optional ByVal Desc As String = Nothing) As Exception
        If m_WaitHandle.WaitOne(timeout, False) = False Then
            If String.IsNullOrEmpty(Desc) Then
                Return New ApplicationException(My.Resources.EndOfJobCallback_TimeOut, m_WasException)
            Else
                Return New ApplicationException(Desc & ": " & My.Resources.EndOfJobCallback_TimeOut, m_WasException)
            End If
        Else
            Return m_WasException
        End If
    End Function

    ''' <summary>
    ''' Wywoluje callback - jesli w konstruktorze podano delegata
    ''' wewyj: Param -> RetParam
    ''' </summary>
    Public Sub CallCallback()
        CallCallback(Nothing, Nothing)
    End Sub
    Public Sub CallCallback(ByVal ret As Object)
        CallCallback(ret, Nothing)
    End Sub
    ''' <summary>
    ''' Passing Nothing keeps an exception recorded by an earlier call rather than clearing it.
    ''' </summary>
    Public Sub CallCallback(ByVal ret As Object, ByVal WasException As Exception)
        If WasException IsNot Nothing Then
            m_WasException = WasException
        End If

        Try

            If m_CallBack IsNot Nothing Then
                If m_SynchContx Is Nothing Then
                    m_CallBack.Invoke(ret, Me)
                Else
                    ' Post is asynchronous, so the Finally below sets the event before the
                    ' delegate has run on the context's thread. A waiter may resume before the
                    ' callback finishes.
                    m_SynchContx.Post(AddressOf Callback, ret)
                End If
            End If
        Finally
            m_WaitHandle.Set()
        End Try

    End Sub
    ''' <summary>
    ''' Runs on the posted context. Its exceptions are logged through the current engine when there
    ''' is one, and otherwise dropped, so they do not escape onto that context's thread.
    ''' </summary>
    Private Sub Callback(ByVal o As Object)
        Try

            m_CallBack.Invoke(o, Me)

        Catch ex As Exception
            If DccEngine.CurrentEngine IsNot Nothing Then DccEngine.CurrentEngine.Log_Exception(ex, Nothing)
        End Try
    End Sub

End Class
