Imports System.Data.OleDb
Imports System.IO

Module modDatabase
    Private msModuleName As String = "modDatabase"

    ' The Access database of the queues (tblProcessesToKill, tblServicesToChange), beside the XML lists
    Public gsDatabasePath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & My.Application.Info.AssemblyName & "\AdminControl.accdb"
    Public db As OleDbConnection

    ''' <summary>
    ''' Opens the connection to the database at sPath, "" meaning gsDatabasePath. A missing file is
    ''' made first, with its two tables. True when the connection is open.
    ''' </summary>
    Public Function ConnectToDatabase(ByRef oConnection As OleDbConnection, ByVal sPath As String) As Boolean
        ConnectToDatabase = False
        Try
            If sPath = "" Then sPath = gsDatabasePath
            Dim sConnection As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & sPath

            If File.Exists(sPath) = False Then
                Dim oCatalog As Object = CreateObject("ADOX.Catalog")
                oCatalog.Create(sConnection)
                oCatalog = Nothing
                oConnection = New OleDbConnection(sConnection)
                oConnection.Open()
                Using oCommand As New OleDbCommand("CREATE TABLE tblProcessesToKill (ID COUNTER PRIMARY KEY, ProcessID LONG, ProcessName TEXT(255), UserName TEXT(255))", oConnection)
                    oCommand.ExecuteNonQuery()
                    oCommand.CommandText = "CREATE TABLE tblServicesToChange (ID COUNTER PRIMARY KEY, ServiceName TEXT(255), DoStart YESNO)"
                    oCommand.ExecuteNonQuery()
                End Using
            End If

            If oConnection Is Nothing Then oConnection = New OleDbConnection(sConnection)
            If oConnection.State <> ConnectionState.Open Then oConnection.Open()
            ConnectToDatabase = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ConnectToDatabase", ex.Message, Erl())
        End Try
    End Function
End Module
