' Builds machine-wide file paths and SQL Server connection strings from the assembly's company and
' product names. GetAppDataPath works out its folder once and caches it, so AppConfig and App
' always get the same location.
Namespace Support

Friend Module AppEnvironment

    Friend Function GetAppDataPath() As String
        ' The Static local keeps its value between calls, so the path is built only on the first
        ' call.
        Static commonAppDataPath As String = Nothing
        If commonAppDataPath Is Nothing Then
            commonAppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            ' Trim strips invalid path characters only from the ends of the name, not from its
            ' middle.
            commonAppDataPath = IO.Path.Combine(commonAppDataPath, My.Application.Info.CompanyName.Trim(IO.Path.GetInvalidPathChars))
            commonAppDataPath = IO.Path.Combine(commonAppDataPath, My.Application.Info.ProductName.Trim(IO.Path.GetInvalidPathChars))
        End If
        Return commonAppDataPath
    End Function

    Private Function GetConStr(server As String, database As String, useIntegrated As Boolean, user As String, password As String) As String
        ' A 5-second connect timeout makes an unreachable server fail quickly.
        Dim builder As New Data.SqlClient.SqlConnectionStringBuilder With {
                                        .ApplicationName = My.Application.Info.ProductName,
                                        .ConnectTimeout = 5,
                                        .DataSource = server,
                                        .InitialCatalog = database
                                        }
        ' With integrated security, the user and password arguments are ignored.
        If useIntegrated Then
            builder.IntegratedSecurity = True
        Else
            builder.IntegratedSecurity = False
            builder.UserID = user
            builder.Password = password
        End If
        Return builder.ConnectionString
    End Function

End Module

End Namespace
