Imports System.Security.Cryptography
Imports System.Management

Partial Module Functions


    Function RecodeRegEx(Input As String) As String
        ' Any exception, such as a Nothing input, is swallowed and the function returns Nothing.
        Try
            ' Every backslash is doubled for the R string, so "a\b" and "a\\" become "a\\b" and
            ' "a\\\\".
            Return Input.Replace("\", "\\")
        Catch ex As Exception

        End Try
    End Function


End Module
