' Builds the R source for a ggforce::geom_mark_circle layer. RCode appends each argument as
' "name=value, ", writes optional string settings only when they are non-empty, and always writes
' na.rm and inherit.aes. It then removes the last separator and closes the call with ") + " and a
' newline, so that another ggplot term can follow.
Imports System
Imports System.Math
Imports System.ComponentModel

Partial Public Class DataClass
#Region "Plot Layers"

    Partial Public Class geom_mark_circle

        Public ReadOnly Property RCode() As String
            Get
                Dim R As String
                '------------------------------------------ Determine geom
                R = ""
                R &= "ggforce::geom_mark_circle("

                '------------------------------------------ Aes
                If aes.Data <> "" Then R &= "data=" & aes.DataFinal & ", "
                Dim AESProp As String = aes.GetAESProperties
                If AESProp <> "" Then
                    R &= "aes(" & AESProp
                    ' Removes the trailing separator the aes text ends with. For example, "x=a,
                    ' y=b, " becomes "aes(x=a, y=b), ".
                    If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                    R &= "), "
                End If
                Dim noAESProp As String = aes.GetNonAESProperties
                If noAESProp <> "" Then R &= noAESProp
                ' Position text is appended with no separator of its own. It must be empty or end
                ' in ", " so that stat= stays a separate argument.
                R &= position.RCode

                '------------------------------------------ Stat
                If stat <> "" Then R &= "stat=""" & stat & """, "

                '------------------------------------------ Geom Specific
                If n <> "" Then R &= "n=" & n & ", "
                If expand <> "" Then R &= "expand=" & expand & ", "
                If radius <> "" Then R &= "radius=" & radius & ", "

                '------------------------------------------ Misc
                If na_rm = True Then
                    R &= "na.rm=TRUE, "
                Else
                    R &= "na.rm=FALSE, "
                End If
                If show_legend <> "" Then R &= "show.legend=" & show_legend & ", "
                If inherit_aes = True Then
                    R &= "inherit.aes=TRUE, "
                Else
                    R &= "inherit.aes=FALSE, "
                End If
                ' inherit.aes is always appended last with a trailing ", ", so this trim always
                ' removes that final separator.
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                ' R reads an expression ending in "+" as unfinished, so the text that follows this
                ' layer must supply the next term.
                R &= ") + " & vbNewLine
                Return R
            End Get
        End Property

    End Class

#End Region
End Class
