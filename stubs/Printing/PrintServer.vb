' Stand-in for the Windows print spooler (System.Printing), which Mono does not have. It keeps
' this user's printer connections (\\server\share), one a line, in a small text file; the default
' line starts with "*". Nothing is printed and no server is asked.
Namespace System.Printing

    Public Enum EnumeratedPrintQueueTypes
        Local
        [Shared]
        Connections
    End Enum

    Public Class PrintServer
        Implements IDisposable

        Public Property Name As String

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class PrintQueue
        Public ReadOnly Property Name As String
        Public ReadOnly Property ShareName As String
        Public ReadOnly Property HostingPrintServer As PrintServer
        Public ReadOnly Property FullName As String

        Friend Sub New(ByVal connection As String)
            FullName = connection
            Dim cut As Integer = connection.LastIndexOf("\"c)
            ShareName = connection.Substring(cut + 1)
            ' Name is the share name here, while on the real class it is the printer's name on its
            ' server, which can differ from the share.
            Name = ShareName
            HostingPrintServer = New PrintServer With {.Name = connection.Substring(0, cut)}
        End Sub
    End Class

    Public Class LocalPrintServer
        Inherits PrintServer

        Private Shared ReadOnly StoreFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "printer-connections.txt")
        Private ReadOnly connections As New List(Of String)
        Private defaultConnection As String

        Public Sub New()
            Name = Environment.MachineName
            If File.Exists(StoreFile) Then
                For Each line As String In File.ReadAllLines(StoreFile)
                    If line.StartsWith("*") Then
                        line = line.Substring(1)
                        defaultConnection = line
                    End If
                    If line <> "" Then connections.Add(line)
                Next
            End If
        End Sub

        Public Function ConnectToPrintQueue(ByVal path As String) As Boolean
            If Not path.StartsWith("\\") OrElse path.LastIndexOf("\"c) < 3 Then Throw New PrintQueueException("Invalid printer name: " & path)
            If Not connections.Contains(path, StringComparer.OrdinalIgnoreCase) Then connections.Add(path)
            Save()
            Return True
        End Function

        Public Function DisconnectFromPrintQueue(ByVal path As String) As Boolean
            Dim removed As Boolean = connections.RemoveAll(Function(c) String.Equals(c, path, StringComparison.OrdinalIgnoreCase)) > 0
            If String.Equals(defaultConnection, path, StringComparison.OrdinalIgnoreCase) Then defaultConnection = Nothing
            Save()
            Return removed
        End Function

        ''' <summary>
        ''' The types argument is ignored, and every stored connection is returned whatever kinds
        ''' were asked for.
        ''' </summary>
        Public Function GetPrintQueues(ByVal types As EnumeratedPrintQueueTypes()) As List(Of PrintQueue)
            Return connections.Select(Function(c) New PrintQueue(c)).ToList()
        End Function

        Public Property DefaultPrintQueue As PrintQueue
            Get
                If defaultConnection Is Nothing Then Return Nothing
                Return New PrintQueue(defaultConnection)
            End Get
            Set(ByVal value As PrintQueue)
                defaultConnection = value.FullName
            End Set
        End Property

        Public Sub Commit()
            Save()
        End Sub

        Private Sub Save()
            File.WriteAllLines(StoreFile, connections.Select(Function(c) If(c = defaultConnection, "*" & c, c)))
        End Sub
    End Class

    Public Class PrintQueueException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
