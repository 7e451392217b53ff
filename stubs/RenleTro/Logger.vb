' Stand-in for the RenleTro.Logger library: an application log that hands each message to the
' loggers whose level lets it through. FileLogger appends to a log file.
Imports System.IO

Namespace RenleTro.Logger

    Public Enum LogLevel
        Debug = 0
        Info = 1
        Note = 2
        Warn = 3
        Warning = Warn
        [Error] = 4
        Err = [Error]
        Severe = 5
        Fatal = 6
    End Enum

    Public Enum LogEvents
        STATE_CHANGE
    End Enum

    ''' <summary>
    ''' Appends every message at or above its level to a file, by default the program's name with
    ''' .log beside the program.
    ''' </summary>
    Public Class FileLogger
        Private ReadOnly mLock As New Object()
        Public ReadOnly Level As LogLevel
        Public ReadOnly FileName As String

        Public Sub New(Level As LogLevel)
            Me.Level = Level
            Dim name As String = Path.GetFileNameWithoutExtension(If(Reflection.Assembly.GetEntryAssembly()?.Location, "RenleTro"))
            FileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name & ".log")
        End Sub

        Public Sub Write(Level As LogLevel, Text As String)
            SyncLock mLock
                File.AppendAllText(FileName, String.Format("{0:yyyy-MM-dd HH:mm:ss.fff} [{1}] {2}{3}", DateTime.Now, Level, Text, Environment.NewLine))
            End SyncLock
        End Sub
    End Class

    Public NotInheritable Class AppLogger
        Private Shared ReadOnly mLoggers As New List(Of FileLogger)

        Public Shared Sub Add(Logger As FileLogger)
            SyncLock mLoggers
                mLoggers.Add(Logger)
            End SyncLock
        End Sub

        Public Shared Sub Clear()
            SyncLock mLoggers
                mLoggers.Clear()
            End SyncLock
        End Sub

        ''' <summary>
        ''' Writes to each logger whose level is at or below the message's level.
        ''' </summary>
        Public Shared Sub LogMsg(Level As LogLevel, Format As String, ParamArray Args() As Object)
            Write(Level, Format, Args, False)
        End Sub

        ''' <summary>
        ''' Writes to every logger, whatever its level.
        ''' </summary>
        Public Shared Sub LogMsgUncond(Level As LogLevel, Format As String, ParamArray Args() As Object)
            Write(Level, Format, Args, True)
        End Sub

        ''' <summary>
        ''' Records the event at Info level; True once it is recorded.
        ''' </summary>
        Public Shared Function LogEvent(Evt As LogEvents) As Boolean
            LogMsg(LogLevel.Info, "Event {0}", Evt)
            Return True
        End Function

        Private Shared Sub Write(Level As LogLevel, Format As String, Args() As Object, Always As Boolean)
            Dim text As String = Format
            If Args IsNot Nothing AndAlso Args.Length > 0 Then
                Try
                    text = String.Format(Format, Args)
                Catch ex As FormatException
                    text = Format & " " & String.Join(", ", Args)
                End Try
            End If
            SyncLock mLoggers
                For Each l In mLoggers
                    If Always OrElse Level >= l.Level Then
                        Try
                            l.Write(Level, text)
                        Catch ex As IOException
                        End Try
                    End If
                Next
            End SyncLock
        End Sub
    End Class

End Namespace
