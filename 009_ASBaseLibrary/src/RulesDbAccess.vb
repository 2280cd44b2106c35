' Provides one shared ODBC connection to the rules database, created on first use, and a helper
' that reads a table's column schema through it. The first read of Connection finds a data folder
' from a registry value, loads an XML configuration file from that folder, and picks the
' connection string whose row matches the process bitness and the name AstorRules. Later reads
' reuse the same object and reopen it when it is closed or broken. GetColumns goes through
' Connection, so its queries share that one connection.
Imports System.Data.Odbc

Public Class RulesDbAccess
    ''' <summary>
    ''' Stays Nothing until Connection first runs, and is set back to Nothing if configuration
    ''' loading fails, so the next read starts over.
    ''' </summary>
    Public Shared ThisConnection As OdbcConnection
    Public Shared ReadOnly Property Connection() As OdbcConnection
        Get
            Try
                Dim DatabasePath As String
                If ThisConnection Is Nothing Then
                    ThisConnection = New OdbcConnection
                    Dim accessNotOk As Boolean = False

                    accessNotOk = True
                    ' A missing registry value comes back as Nothing, which VB compares equal to
                    ' an empty string, so the fixed default folder is used instead.
                    DatabasePath = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Welvidex\AdvanceSteel\2010\Environment", "DataPath", Nothing))
                    If DatabasePath = "" Then
                        DatabasePath = "C:\Documents and Settings\All Users\Application Data\Welvidex\AdvanceSteel\2010\"
                    End If
                    If accessNotOk = True Then
                        Dim PathEnd As String
                        ' Handles the separator either way: "C:\Data\" and "C:\Data" both give
                        ' "C:\Data\Configuration\DatabaseConfiguration.xml".
                        If DatabasePath.EndsWith("\") = True Then
                            PathEnd = DatabasePath & "Configuration\DatabaseConfiguration.xml"
                        Else
                            PathEnd = DatabasePath & "\Configuration\DatabaseConfiguration.xml"
                        End If

                        Dim configDataset As DataSet = New DataSet
                        Dim reader As System.IO.FileStream = Nothing
                        Try
                        reader = New System.IO.FileStream(PathEnd, IO.FileMode.Open)
                        configDataset.ReadXml(reader)
                        Dim index As Integer

                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which
                        ' decides whether x86 or x64 rows are searched. Only the first table is
                        ' scanned, and the first matching row wins.
                        If 4 = IntPtr.Size Then

                            For index = 0 To configDataset.Tables(0).Rows.Count() - 1
                                If configDataset.Tables(0).Rows(index)("Platform").ToString = "x86" AndAlso configDataset.Tables(0).Rows(index)("Name").ToString = "AstorRules" Then
                                    ThisConnection.ConnectionString = configDataset.Tables(0).Rows(index)("Value").ToString
                                    Exit For
                                End If
                            Next index
                        Else
                            For index = 0 To configDataset.Tables(0).Rows.Count() - 1
                                If configDataset.Tables(0).Rows(index)("Platform").ToString = "x64" AndAlso configDataset.Tables(0).Rows(index)("Name").ToString = "AstorRules" Then
                                    ThisConnection.ConnectionString = configDataset.Tables(0).Rows(index)("Value").ToString
                                    Exit For
                                End If
                            Next index

                            ' In this branch, an empty string means no matching row was found, so
                            ' a built-in ODBC string is used.
                            If (ThisConnection.ConnectionString = "") Then
                                ThisConnection.ConnectionString = "DRIVER={Advance ODBC Driver};UID=;PWD=" & _
                                                                  ";DBQ=C:\Documents and Settings\All Users\Application Data\Welvidex\AdvanceSteel\2009" & _
                                                                  "\Steel\Data\AstorRules.mdb"
                            End If
                        End If
                        Catch
                            ' Leaves no half-configured connection behind, then rethrows the
                            ' exception to the caller.
                            ThisConnection = Nothing
                            Throw
                        Finally
                            ' Closes the configuration file whether parsing succeeded or failed.
                            If reader IsNot Nothing Then reader.Close()
                        End Try

                    End If
                End If


                ' Callers always get an open connection. An already open one is returned
                ' unchanged.
                If ThisConnection.State = ConnectionState.Broken Or _
                   ThisConnection.State = ConnectionState.Closed Then
                    ThisConnection.Open()
                End If
                Return ThisConnection
            Catch ex As Exception
                Throw ex
            End Try
        End Get
    End Property
    ''' <summary>
    ''' TableName is joined straight into the SQL, so it must be a valid table name. Every row is
    ''' fetched, and only the filled table's column collection is returned, or Nothing if no table
    ''' came back.
    ''' </summary>
    Friend Shared Function GetColumns(ByVal TableName As String) As DataColumnCollection
        Try
            Dim SQL As String = "SELECT * FROM " & TableName
            Dim DA As New OdbcDataAdapter(SQL, Connection)
            Dim DS As New DataSet
            DA.Fill(DS)
            If DS.Tables.Count > 0 Then
                Return DS.Tables(0).Columns
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
