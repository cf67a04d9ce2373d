Imports System.Security.Cryptography
Imports System.Management

Partial Module Functions


    Function RecodeRegEx(Input As String) As String
        ' Any exception, such as a Nothing input, is swallowed and the function returns Nothing.
        Try
            Dim Result As String = ""
            For i As Integer = 0 To Input.Length - 1
                If Input.Substring(i, 1) = "\" Then
                    ' Every backslash is doubled for the R string, so "a\b" and "a\\" become
                    ' "a\\b" and "a\\\\".
                    Result &= "\\"
                Else
                    Result &= Input.Substring(i, 1)
                End If
            Next
            Return Result
        Catch ex As Exception

        End Try
    End Function


End Module
