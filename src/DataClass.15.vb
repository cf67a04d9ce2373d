' Builds the R source text for one ggthemes::geom_tufteboxplot layer and declares the
' per-aesthetic flag fields of the serializable geom_aes class. RCode reads the layer's settings
' and joins them into a single call string. The data argument comes first, then the aes(...)
' mapping, then the non-aes properties, then position.RCode, then the optional named arguments.
' Each fragment ends in ", " and the trailing separator is trimmed once at the end. The geom_aes
' constructor assigns Name and parent before it calls SetAESVisibility.
Imports System.ComponentModel

Partial Public Class DataClass
    Partial Public Class geom_tufteboxplot

        Public ReadOnly Property RCode As String
            Get
                ' Each piece appended below ends with ", " so pieces can be added in any
                ' combination; only the last separator is removed at the end. For example, with no
                ' data, empty aes and non-aes strings, an empty position.RCode, stat "boxplot", no
                ' outlier or offset values, na_rm False and inherit_aes True, the result is
                ' ggthemes::geom_tufteboxplot(stat="boxplot", na.rm=FALSE, inherit.aes=TRUE) +
                ' followed by CRLF.
                Dim sRes As String = ""
                sRes = sRes & "ggthemes::geom_tufteboxplot("
                If aes.Data <> "" Then
                    ' The test is on Data, but the text written is DataFinal.
                    sRes = sRes & "data=" & aes.DataFinal & ", "
                End If
                Dim slocalAES As String = aes.GetAESProperties
                If (slocalAES <> "") Then
                    sRes = sRes & "aes(" & slocalAES
                    ' sRes ends with slocalAES here, so this strips a trailing separator from the
                    ' aesthetic list before the closing parenthesis of aes() is added.
                    If sRes.EndsWith(", ") Then
                        sRes = sRes.Substring(0, sRes.Length - 2)
                    End If
                    sRes = sRes & "), "
                End If
                Dim slocalNonAES As String = aes.GetNonAESProperties
                ' The non-aes text is appended as given, with no separator added, so it must
                ' already carry its own trailing ", " if it is not empty.
                If slocalNonAES <> "" Then sRes = sRes & slocalNonAES


                sRes = sRes & position.RCode

                If stat <> "" Then
                    ' stat is the only value wrapped in R quotes here. The outlier, offset, type
                    ' and show_legend values go in verbatim, so callers must pass valid R
                    ' expressions, such as a quoted colour string or TRUE/FALSE.
                    sRes = sRes & "stat=""" & stat & """, "
                End If
                If outlier_colour <> "" Then
                    sRes = sRes & "outlier.colour=" & outlier_colour & ", "
                End If
                If outlier_shape <> "" Then
                    sRes = sRes & "outlier.shape=" & outlier_shape & ", "
                End If
                If outlier_size <> "" Then
                    sRes = sRes & "outlier.size=" & outlier_size & ", "
                End If
                If outlier_stroke <> "" Then
                    sRes = sRes & "outlier.stroke=" & outlier_stroke & ", "
                End If
                If voffset <> "" Then
                    sRes = sRes & "voffset =" & voffset & ", "
                End If
                If hoffset <> "" Then
                    sRes = sRes & "hoffset =" & hoffset & ", "
                End If
                If median_type <> "" Then
                    sRes = sRes & "median.type =" & median_type & ", "
                End If
                If whisker_type <> "" Then
                    sRes = sRes & "whisker.type =" & whisker_type & ", "
                End If
                ' na.rm and inherit.aes are Booleans, so they are always written out, even when
                ' they match the defaults.
                If na_rm Then
                    sRes = sRes & "na.rm=TRUE, "
                Else
                    sRes = sRes & "na.rm=FALSE, "
                End If
                If show_legend <> "" Then
                    sRes = sRes & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes Then
                    sRes = sRes & "inherit.aes=TRUE, "
                Else
                    sRes = sRes & "inherit.aes=FALSE, "
                End If
                ' inherit.aes always adds ", " just above, so at this point the check always finds
                ' a separator to remove.
                If sRes.EndsWith(", ") Then
                    sRes = sRes.Substring(0, sRes.Length - 2)
                End If
                ' The call ends with " + " and a line break so the next ggplot2 layer or component
                ' can be concatenated directly after it.
                sRes = sRes & ") + " & vbCrLf
                Return sRes
            End Get
        End Property
    End Class


    <Serializable> Partial Public Class geom_aes

        ''' <summary>
        ''' Backing field for Name, which the constructor sets from its first argument.
        ''' </summary>
        Private m_Name As String
        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
            End Set
        End Property
        ''' <summary>
        ''' Both strings start as empty rather than Nothing, so comparisons with "" behave the same
        ''' before any value is assigned.
        ''' </summary>
        Private m_DataFilter As String = ""

        Private m_Data As String = ""

        'Geometried

        'axis
        'domain

        ''' <summary>
        ''' Search possible Geometrie
        ''' </summary>

        Public g_isAES_group As Boolean = True
        ''' <summary>
        ''' These g_isAES flags start True for the positional and grouping aesthetics. They start
        ''' False for intercepts, slope, map, the box statistics and the styling and text
        ''' aesthetics. Area, subgroup and conds also start True.
        ''' </summary>
        Public g_isAES_x As Boolean = True
        Public g_isAES_x0 As Boolean = True
        Public g_isAES_y0 As Boolean = True

        Public g_isAES_r As Boolean = True
        Public g_isAES_explode As Boolean = True
        Public g_isAES_r0 As Boolean = True
        Public g_isAES_start As Boolean = True
        Public g_isAES_end As Boolean = True
        Public g_isAES_sample As Boolean = True

        Public g_isAES_xend As Boolean = True
        Public g_isAES_xmax As Boolean = True
        Public g_isAES_xmin As Boolean = True
        ''' <summary>
        ''' Intercept and slope aesthetics start disabled, unlike the other positional ones above
        ''' and below.
        ''' </summary>
        Public g_isAES_xintercept As Boolean = False
        Public g_isAES_yintercept As Boolean = False
        Public g_isAES_slope As Boolean = False
        Public g_isAES_intercept As Boolean = False
        Public g_isAES_y As Boolean = True
        Public g_isAES_yend As Boolean = True
        Public g_isAES_ymax As Boolean = True
        Public g_isAES_ymin As Boolean = True
        Public g_isAES_z As Boolean = True

        Public g_isAES_map As Boolean = False
        Public g_isAES_mapId As Boolean = True

        ''' <summary>
        ''' lower, middle and upper start disabled like the styling aesthetics, not like the
        ''' positional block.
        ''' </summary>
        Public g_isAES_lower As Boolean = False
        Public g_isAES_middle As Boolean = False
        Public g_isAES_upper As Boolean = False
        Public g_isAES_alpha As Boolean = False
        Public g_isAES_color As Boolean = False

        Public g_isAES_fill As Boolean = False
        Public g_isAES_size As Boolean = False
        Public g_isAES_stroke As Boolean = False
        Public g_isAES_lineheight As Boolean = False
        Public g_isAES_shape As Boolean = False
        Public g_isAES_linetype As Boolean = False
        Public g_isAES_label As Boolean = False
        Public g_isAES_family As Boolean = False
        Public g_isAES_fontface As Boolean = False
        Public g_isAES_hjust As Boolean = False
        Public g_isAES_vjust As Boolean = False

        Public g_isAES_angle As Boolean = False
        Public g_isAES_weigth As Boolean = False
        Public g_isAES_width As Boolean = False
        Public g_isAES_height As Boolean = False
        Public g_isAES_radius As Boolean = False
        Public g_isAES_min_height As Boolean = False
        Public g_isAES_min_width As Boolean = False
        Public g_isAES_scale As Boolean = False
        Public g_isAES_rel_min_height As Boolean = False
        Public g_isAES_frame As Boolean = False
        Public g_isAES_text As Boolean = False
        Public g_isAES_ids As Boolean = False
        ''' <summary>
        ''' area, subgroup and conds are the only aesthetics after the styling block whose
        ''' availability defaults to True.
        ''' </summary>
        Public g_isAES_area As Boolean = True
        Public g_isAES_subgroup As Boolean = True
        Public g_isAES_conds As Boolean = True

        ''' <summary>
        ''' Use if Geometrie cs 'true	
        ''' </summary>

        Public g_isUsed_group As Boolean = False
        ''' <summary>
        ''' Every g_isUsed flag starts False, so an aesthetic counts as in use only after code sets
        ''' it explicitly. Each one pairs by suffix with a g_isAES flag above.
        ''' </summary>
        Public g_isUsed_x As Boolean = False
        Public g_isUsed_x0 As Boolean = False
        Public g_isUsed_y0 As Boolean = False

        Public g_isUsed_r As Boolean = False
        Public g_isUsed_explode As Boolean = False
        Public g_isUsed_r0 As Boolean = False
        Public g_isUsed_start As Boolean = False
        Public g_isUsed_end As Boolean = False
        Public g_isUsed_sample As Boolean = False


        Public g_isUsed_xend As Boolean = False
        Public g_isUsed_xmax As Boolean = False
        Public g_isUsed_xmin As Boolean = False
        Public g_isUsed_xintercept As Boolean = False
        Public g_isUsed_yintercept As Boolean = False
        Public g_isUsed_slope As Boolean = False
        Public g_isUsed_intercept As Boolean = False
        Public g_isUsed_y As Boolean = False
        Public g_isUsed_yend As Boolean = False
        Public g_isUsed_ymax As Boolean = False
        Public g_isUsed_ymin As Boolean = False
        Public g_isUsed_z As Boolean = False

        Public g_isUsed_map As Boolean = False
        Public g_isUsed_mapId As Boolean = False

        Public g_isUsed_lower As Boolean = False
        Public g_isUsed_middle As Boolean = False
        Public g_isUsed_upper As Boolean = False
        Public g_isUsed_alpha As Boolean = False
        Public g_isUsed_color As Boolean = False

        Public g_isUsed_fill As Boolean = False
        Public g_isUsed_size As Boolean = False
        Public g_isUsed_stroke As Boolean = False
        Public g_isUsed_lineheight As Boolean = False
        Public g_isUsed_shape As Boolean = False
        Public g_isUsed_linetype As Boolean = False
        Public g_isUsed_label As Boolean = False
        Public g_isUsed_family As Boolean = False
        Public g_isUsed_fontface As Boolean = False
        Public g_isUsed_hjust As Boolean = False
        Public g_isUsed_vjust As Boolean = False

        Public g_isUsed_angle As Boolean = False
        Public g_isUsed_weigth As Boolean = False
        Public g_isUsed_width As Boolean = False
        Public g_isUsed_height As Boolean = False
        Public g_isUsed_radius As Boolean = False

        ''' <summary>
        ''' scale is placed before min_height here, while in the g_isAES block it follows min_width;
        ''' match by name, not by position.
        ''' </summary>
        Public g_isUsed_scale As Boolean = False
        Public g_isUsed_min_height As Boolean = False
        Public g_isUSed_min_width As Boolean = False
        Public g_isUsed_rel_min_height As Boolean = False


        Public g_isUsed_frame As Boolean = False
        Public g_isUsed_text As Boolean = False
        Public g_isUsed_ids As Boolean = False

        Public g_isUsed_area As Boolean = False
        Public g_isUsed_subgroup As Boolean = False
        Public g_isUsed_conds As Boolean = False

        Public Sub New(_Name As String, _Parent As Object)
            ' Name and parent are both assigned before SetAESVisibility runs.
            Name = _Name
            parent = _Parent
            ' SetAESVisibility is called last, after the field initializers above have set their
            ' defaults.
            SetAESVisibility()
        End Sub

    End Class

End Class
