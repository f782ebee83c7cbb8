Imports System.Diagnostics
Imports System.Windows.Forms

''' <summary>
''' Shared logging and message helpers. Each writes through My.Application.Log with
''' BuildVersionString, and most also queue a short line in m_ErrorLog.
''' </summary>
Public Module Globals

    Public gReaderData As ReaderData
    ''' <summary>
    ''' Set to True by msgException and msgError; nothing here resets it.
    ''' </summary>
    Public gDataProblem As Boolean
    ' log for copy to clipboard when figuring out bugs from emails.
    ' but also a generic way to real/reset queue and raise errors to windows event logs.
    Public m_ErrorLog As New System.Collections.Queue()
    ''' <summary>
    ''' Logs a Critical entry with the exception type, message and stack trace. It then queues the
    ''' throwing method's name with both messages and shows only UserMsg to the user.
    ''' </summary>
    Public Sub msgException(ByVal ex As Exception, ByVal UserMsg As String) 'Severe
        gDataProblem = True
        Dim s As String = UserMsg & vbCrLf & "   Exception: " & ex.GetType.ToString & " " & ex.Message & "  Stacktrace follows:" & vbCrLf & ex.StackTrace & vbCrLf & "    " & BuildVersionString & "   Log time: "
        My.Application.Log.WriteEntry(s, TraceEventType.Critical)

        m_ErrorLog.Enqueue(ex.TargetSite.Name & ": " & UserMsg & " " & ex.Message)
        MessageBox.Show(UserMsg, m_szApplicationName)
    End Sub

    Public Sub msgException(ByVal ex As Exception) 'Severe
        gDataProblem = True
        Dim s As String = "Exception: " & ex.GetType.ToString & " " & ex.Message & "  Stacktrace follows:" & vbCrLf & ex.StackTrace & vbCrLf & "    " & BuildVersionString & "   Log time: "
        My.Application.Log.WriteEntry(s, TraceEventType.Critical)

        m_ErrorLog.Enqueue(ex.TargetSite.Name & ": " & ex.Message)
        ' Without a user message, the box shows fixed text; the details go only to the log and the
        ' queue.
        MessageBox.Show("An unusual error has occurred. See the log file for details.", m_szApplicationName)
    End Sub


    Public Sub msgError(ByVal msg As String) 'Error
        gDataProblem = True
        My.Application.Log.WriteEntry("Error to user: " & msg & vbCrLf & "    " & BuildVersionString & " Log time: ", TraceEventType.Error)
        m_ErrorLog.Enqueue(msg)
        MessageBox.Show(msg, m_szApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Logs at Error level and queues the text but, unlike msgError, leaves gDataProblem unchanged.
    ''' </summary>
    Public Sub msgWarning(ByVal msg As String)
        ' except I want to log the warnings, and see if they happen during programming, which would indicate bugs
        My.Application.Log.WriteEntry("Warning to user: " & msg & vbCrLf & "    " & BuildVersionString & " Log time: ", TraceEventType.Error)
        m_ErrorLog.Enqueue(msg)
        MessageBox.Show(msg, m_szApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    ''' <summary>
    ''' msgLog and msgDebug only log and queue. They show no box and do not change gDataProblem.
    ''' </summary>
    Public Sub msgLog(ByVal msg As String)
        My.Application.Log.WriteEntry("Error to log: " & msg & vbCrLf & "    " & BuildVersionString & "   Log time: ", TraceEventType.Error)
        m_ErrorLog.Enqueue(msg)
    End Sub

    Public Sub msgDebug(ByVal msg As String)
        ' debugging right now:
        My.Application.Log.WriteEntry("Debug message: " & msg & vbCrLf & "    " & BuildVersionString & "   Log time: ", TraceEventType.Error)

        m_ErrorLog.Enqueue(msg)
    End Sub
    Public Sub msgInfo(ByVal msg As String) 'Informational
        ' Shows a box only; nothing is logged or queued.
        MessageBox.Show(msg, m_szApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private m_szVersionString As String
    ''' <summary>
    ''' Every log line written by these helpers appends this value.
    ''' </summary>
    Public Property BuildVersionString As String
        Get
            Return m_szVersionString
        End Get
        Set(ByVal value As String)
            m_szVersionString = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the same queue the helpers fill, so clearing it clears the shared log.
    ''' </summary>
    Public ReadOnly Property ErrorLog() As Queue
        Get
            Return m_ErrorLog
        End Get
    End Property

    Private m_szApplicationName As String
    ''' <summary>
    ''' Write-only; every message box here uses the stored value as its title.
    ''' </summary>
    Public WriteOnly Property ApplicationName() As String
        Set(ByVal value As String)
            m_szApplicationName = value
        End Set
    End Property

    Public Const TimeCountMinutes As Integer = 5
    Public Const ActivationStampSecondsIntervalLength30AndEarlier As Integer = 15
    Public Const ActivationStampSecondsIntervalLength40AndLater As Integer = 20
    Public Const ActivationStampMinutesIntervallength As Integer = 8

End Module
