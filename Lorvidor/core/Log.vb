Namespace Core.Diagnostics
    ''' <summary>
    ''' A log that keeps the messages up to its level; a message above that level is not logged.
    ''' </summary>
    Public MustInherit Class Log

        ''' <summary>
        ''' From the quietest to the most verbose; --log N gives the level as a number.
        ''' </summary>
        Public Enum Levels
            [Error] = 1
            Warning = 2
            Information = 3
            Debug = 4
        End Enum

        Public Enum Types
            [Error]
            Exception
            Warning
            Trace
        End Enum

        ''' <summary>
        ''' One text of several lines: the first line, then a "name: value" line for each Append.
        ''' </summary>
        Public Class Message
            Private ReadOnly _lines As New List(Of String)

            Public Sub New(text As String)
                _lines.Add(text)
            End Sub

            Public Sub New(name As String, value As String)
                Append(name, value)
            End Sub

            Public Function Append(name As String, value As String) As Message
                _lines.Add(name & ": " & value)
                Return Me
            End Function

            Public Function Append(elapsed As TimeSpan) As Message
                Return Append("elapsed", elapsed.ToString())
            End Function

            Public Overrides Function ToString() As String
                Return String.Join(vbLf, _lines)
            End Function
        End Class

        Private ReadOnly _level As Levels

        Protected Sub New(level As Levels)
            _level = level
        End Sub

        Public Sub Log(message As Message, type As Types, level As Levels)
            If level <= _level Then Write(message.ToString(), type, level)
        End Sub

        Protected MustOverride Sub Write(text As String, type As Types, level As Levels)

        ''' <summary>
        ''' Hands each message to every log of the pool.
        ''' </summary>
        Public Class Pool
            Private ReadOnly _logs As IEnumerable(Of Log)

            Public Sub New(logs As IEnumerable(Of Log))
                _logs = logs
            End Sub

            Public Sub Log(message As Message, type As Types, level As Levels)
                For Each item In _logs
                    item.Log(message, type, level)
                Next
            End Sub

            Public Sub Debug(message As Message)
                Log(message, Types.Trace, Levels.Debug)
            End Sub

            Public Sub Information(message As Message)
                Log(message, Types.Trace, Levels.Information)
            End Sub

            Public Sub Warning(message As Message)
                Log(message, Types.Warning, Levels.Warning)
            End Sub

            ''' <summary>
            ''' A warning that is logged at every level.
            ''' </summary>
            Public Sub Alert(message As Message)
                Log(message, Types.Warning, Levels.Error)
            End Sub

            Public Sub [Error](message As Message, exception As Exception)
                Log(message.Append("exception", exception.Message), Types.Error, Levels.Error)
            End Sub
        End Class

        ''' <summary>
        ''' Raises NewMessage for each message it keeps.
        ''' </summary>
        Public Class WithEventsLog
            Inherits Log

            Public Event NewMessage(message As String, type As Types, level As Levels)

            Public Sub New(level As Levels)
                MyBase.New(level)
            End Sub

            Protected Overrides Sub Write(text As String, type As Types, level As Levels)
                RaiseEvent NewMessage(text, type, level)
            End Sub
        End Class

        ''' <summary>
        ''' Writes each message it keeps to the system event log under its source.
        ''' </summary>
        Public Class EventLog
            Inherits Log

            Private ReadOnly _source As String

            Public Sub New(source As String, level As Levels)
                MyBase.New(level)
                _source = source
            End Sub

            Protected Overrides Sub Write(text As String, type As Types, level As Levels)
                Dim entryType = If(type = Types.Error OrElse type = Types.Exception, EventLogEntryType.Error,
                                   If(type = Types.Warning, EventLogEntryType.Warning, EventLogEntryType.Information))
                System.Diagnostics.EventLog.WriteEntry(_source, text, entryType)
            End Sub
        End Class
    End Class
End Namespace
