' Two nested parts of DataClass live here. geom_aes gains a method that turns its aesthetic
' settings into one text of name=value pairs. A pair is added only when its value is non-empty and
' its matching g_isUsed flag is set. Three further pairs are allowed only when the object two
' parent levels up reports interactive mode. stat_geom is a serializable holder that keeps one
' string field per aesthetic, two parallel sets of Boolean flags (g_isAES_* and g_isUsed_*) and a
' few is_*_Applied switches; its constructor only passes a name on.
Imports System.Windows.Threading
Imports unvell.ReoGrid
Imports GMap.NET.MapProviders
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports unvell.ReoGrid.Events
Imports System.Windows.Forms.LinkLabel
Imports GMap.NET.Internals

Partial Public Class DataClass
    Partial Public Class geom_aes

        ''' <summary>
        ''' Builds the result by walking the aesthetics in the fixed order written below and
        ''' appending "key=value, " for each one that passes its test. The output order is therefore
        ''' the code order, not the field order. For example, with group="cyl" and x="mpg", both
        ''' flags set and nothing else, the trace gives "group=cyl, " then "group=cyl, x=mpg, ".
        ''' </summary>
        Public Function GetAllProperties() As String
            Dim _info_ As String = ""
            ' Comparison binds tighter than Not in Visual Basic, so each test reads as Not (value
            ' = "") And flag. And does not short-circuit, so both sides are always evaluated. A
            ' value of Nothing compares equal to "" under Visual Basic string comparison, so unset
            ' fields are skipped the same way as empty ones.
            If Not group = "" And g_isUsed_group Then
                _info_ = _info_ & "group=" & group & ", "
            End If
            If Not x = "" And g_isUsed_x Then
                _info_ = _info_ & "x=" & x & ", "
            End If
            If Not xend = "" And g_isUsed_xend Then
                _info_ = _info_ & "xend=" & xend & ", "
            End If
            If Not x0 = "" And g_isUsed_x0 Then
                _info_ = _info_ & "x0=" & x0 & ", "
            End If
            If Not y0 = "" And g_isUsed_y0 Then
                _info_ = _info_ & "y0=" & y0 & ", "
            End If
            If Not r = "" And g_isUsed_r Then
                _info_ = _info_ & "r=" & r & ", "
            End If
            If Not explode = "" And g_isUsed_explode Then
                _info_ = _info_ & "explode=" & explode & ", "
            End If
            If Not r0 = "" And g_isUsed_r0 Then
                _info_ = _info_ & "r0=" & r0 & ", "
            End If
            If Not start = "" And g_isUsed_start Then
                _info_ = _info_ & "start=" & start & ", "
            End If
            ' The field carries a leading underscore because End is a reserved word, but the
            ' emitted key is plain "end".
            If Not _end = "" And g_isUsed_end Then
                _info_ = _info_ & "end=" & _end & ", "
            End If
            If Not xmax = "" And g_isUsed_xmax Then
                _info_ = _info_ & "xmax=" & xmax & ", "
            End If
            If Not xmin = "" And g_isUsed_xmin Then
                _info_ = _info_ & "xmin=" & xmin & ", "
            End If
            If Not y = "" And g_isUsed_y Then
                _info_ = _info_ & "y=" & y & ", "
            End If
            If Not yend = "" And g_isUsed_yend Then
                _info_ = _info_ & "yend=" & yend & ", "
            End If
            If Not ymax = "" And g_isUsed_ymax Then
                _info_ = _info_ & "ymax=" & ymax & ", "
            End If
            If Not ymin = "" And g_isUsed_ymin Then
                _info_ = _info_ & "ymin=" & ymin & ", "
            End If
            If Not z = "" And g_isUsed_z Then
                _info_ = _info_ & "z=" & z & ", "
            End If
            If Not sample = "" And g_isUsed_sample Then
                _info_ = _info_ & "sample=" & sample & ", "
            End If
            If Not scale = "" And g_isUsed_scale Then
                _info_ = _info_ & "scale=" & scale & ", "
            End If
            If Not conds = "" And g_isUsed_conds Then
                _info_ = _info_ & "conds=" & conds & ", "
            End If
            If Not rel_min_height = "" And g_isUsed_rel_min_height Then
                _info_ = _info_ & "rel_min_height=" & rel_min_height & ", "
            End If
            ' The emitted key is "min_height" while the field read is min_heigth, so renaming that
            ' field does not change the text produced.
            If Not min_heigth = "" And g_isUsed_min_height Then
                _info_ = _info_ & "min_height=" & min_heigth & ", "
            End If
            ' Visual Basic names are case-insensitive, so g_isUSed_min_width resolves to the same
            ' flag whatever its capitalisation.
            If Not min_width = "" And g_isUSed_min_width Then
                _info_ = _info_ & "min_width=" & min_width & ", "
            End If
            If Not area = "" And g_isUsed_area Then
                _info_ = _info_ & "area=" & area & ", "
            End If
            If Not subgroup = "" And g_isUsed_subgroup Then
                _info_ = _info_ & "subgroup=" & subgroup & ", "
            End If

            'location specific
            If Not map = "" And g_isUsed_map Then
                _info_ = _info_ & "map=" & map & ", "
            End If
            ' The field is mapId but the key written is "map_id"; callers parsing this text must
            ' look for the underscored form.
            If Not mapId = "" And g_isUsed_mapId Then
                _info_ = _info_ & "map_id=" & mapId & ", "
            End If
            If Not xintercept = "" And g_isUsed_xintercept Then
                _info_ = _info_ & "xintercept=" & xintercept & ", "
            End If
            If Not yintercept = "" And g_isUsed_yintercept Then
                _info_ = _info_ & "yintercept=" & yintercept & ", "
            End If
            If Not slope = "" And g_isUsed_slope Then
                _info_ = _info_ & "slope=" & slope & ", "
            End If
            If Not intercept = "" And g_isUsed_intercept Then
                _info_ = _info_ & "intercept=" & intercept & ", "
            End If
            If Not lower = "" And g_isUsed_lower Then
                _info_ = _info_ & "lower=" & lower & ", "
            End If
            If Not middle = "" And g_isUsed_middle Then
                _info_ = _info_ & "middle=" & middle & ", "
            End If
            If Not upper = "" And g_isUsed_upper Then
                _info_ = _info_ & "upper=" & upper & ", "
            End If
            If Not alpha = "" And g_isUsed_alpha Then
                _info_ = _info_ & "alpha=" & alpha & ", "
            End If
            If Not colour = "" And g_isUsed_color Then
                _info_ = _info_ & "colour=" & colour & ", "
            End If
            If Not fill = "" And g_isUsed_fill Then
                _info_ = _info_ & "fill=" & fill & ", "
            End If
            If Not size = "" And g_isUsed_size Then
                _info_ = _info_ & "size=" & size & ", "
            End If
            If Not stroke = "" And g_isUsed_stroke Then
                _info_ = _info_ & "stroke=" & stroke & ", "
            End If
            If Not lineheight = "" And g_isUsed_lineheight Then
                _info_ = _info_ & "lineheight=" & lineheight & ", "
            End If
            If Not shape = "" And g_isUsed_shape Then
                _info_ = _info_ & "shape=" & shape & ", "
            End If
            If Not linetype = "" And g_isUsed_linetype Then
                _info_ = _info_ & "linetype=" & linetype & ", "
            End If
            If Not label = "" And g_isUsed_label Then
                _info_ = _info_ & "label=" & label & ", "
            End If
            If Not family = "" And g_isUsed_family Then
                ' Only family is wrapped in double quotes through Chr(34), so family=Arial becomes
                ' family="Arial". Every other value is copied as-is, so any quoting they need must
                ' already be inside the stored string.
                _info_ = _info_ & "family=" & Chr(34) & family & Chr(34) & ", "
            End If
            If Not fontface = "" And g_isUsed_fontface Then
                _info_ = _info_ & "fontface=" & fontface & ", "
            End If
            If Not hjust = "" And g_isUsed_hjust Then
                _info_ = _info_ & "hjust=" & hjust & ", "
            End If
            If Not vjust = "" And g_isUsed_vjust Then
                _info_ = _info_ & "vjust=" & vjust & ", "
            End If
            If Not angle = "" And g_isUsed_angle Then
                _info_ = _info_ & "angle=" & angle & ", "
            End If
            ' The key is spelled "weight" while the flag tested is g_isUsed_weigth; both spellings
            ' must be kept in step when editing.
            If Not weight = "" And g_isUsed_weigth Then
                _info_ = _info_ & "weight=" & weight & ", "
            End If
            If Not width = "" And g_isUsed_width Then
                _info_ = _info_ & "width=" & width & ", "
            End If
            If Not height = "" And g_isUsed_height Then
                _info_ = _info_ & "height=" & height & ", "
            End If
            If Not radius = "" And g_isUsed_radius Then
                _info_ = _info_ & "radius=" & radius & ", "
            End If

            ' parent and its parent must both be set, or this line throws, even when none of the
            ' three interactive values is filled. Inside the block the fields iframe, itext and
            ' iids are written under the shorter keys frame, text and ids.
            If parent.parent.IsInteractive Then
                If Not iframe = "" And g_isUsed_frame Then
                    _info_ = _info_ & "frame=" & iframe & ", "
                End If
                If Not itext = "" And g_isUsed_text Then
                    _info_ = _info_ & "text=" & itext & ", "
                End If
                If Not iids = "" And g_isUsed_ids Then
                    _info_ = _info_ & "ids=" & iids & ", "
                End If

            End If
            ' The trailing ", " after the last pair is left in place, and the result is an empty
            ' string when nothing qualifies. A caller that needs a clean argument list has to trim
            ' the tail or test for empty itself.
            Return _info_
        End Function


    End Class
    <Serializable()>
    Partial Public Class stat_geom
        ''' <summary>
        ''' Default switches: X and group start applied, while Y, Ymin, Ymax and Z start off.
        ''' </summary>
        Public is_X_Applied As Boolean = True
        Public is_Y_Applied As Boolean = False
        Public is_Ymin_Applied As Boolean = False
        Public is_Ymax_Applied As Boolean = False
        Public is_Z_applied As Boolean = False
        Public is_group_applied As Boolean = True

        ''' <summary>
        ''' Private backing text for the name; the constructor assigns through Name rather than
        ''' writing this field directly.
        ''' </summary>
        Private m_Name As String
        ''' <summary>
        ''' The aesthetic values are kept as plain strings with no initializer, so each starts as
        ''' Nothing until something assigns it.
        ''' </summary>
        Public group As String
        Public x As String
        Public x0 As String
        Public y0 As String
        Public r As String
        Public r0 As String
        Public explode As String
        Public start As String
        Public _end As String


        Public xend As String
        Public sample As String
        Public xmax As String
        Public xmin As String
        Public xintercept As String
        Public yintercept As String
        Public slope As String
        Public intercept As String
        Public y As String

        Public yend As String
        Public ymax As String
        Public ymin As String
        Public z As String

        Public lower As String
        Public middle As String
        Public upper As String
        Public alpha As String
        Public colour As String
        Public fill As String
        Public size As String
        Public stroke As String
        Public lineheight As String
        Public shape As String
        Public linetype As String
        Public label As String
        Public family As String
        Public fontface As String
        Public hjust As String
        Public vjust As String
        Public angle As String
        ''' <summary>
        ''' In this class the fields are spelled weigth and heigth, while geom_aes emits weight and
        ''' height. Code that copies values between the two types has to map these names by hand.
        ''' </summary>
        Public weigth As String
        Public width As String
        Public heigth As String
        Public radius As String
        Public conds As String
        Public rel_min_height As String
        Public scale As String
        Public min_height As String
        Public min_width As String
        Public area As String
        Public subgroup As String


        ''' <summary>
        ''' The g_isAES_* defaults start True for grouping, positional and range aesthetics (x, y,
        ''' their ends and bounds, z, r, start, end and similar) and for conds, area and subgroup.
        ''' They start False for the line aesthetics xintercept, yintercept, slope and intercept,
        ''' and for the appearance and text aesthetics such as alpha, colour, fill, size and label.
        ''' </summary>
        Public g_isAES_sample As Boolean = True
        Public g_isAES_group As Boolean = True
        Public g_isAES_x As Boolean = True
        Public g_isAES_x0 As Boolean = True
        Public g_isAES_y0 As Boolean = True
        Public g_isAES_r As Boolean = True
        Public g_isAES_r0 As Boolean = True
        Public g_isAES_explode As Boolean = True
        Public g_isAES_start As Boolean = True
        Public g_isAES_end As Boolean = True

        Public g_isAES_xend As Boolean = True
        Public g_isAES_xmax As Boolean = True
        Public g_isAES_xmin As Boolean = True
        ''' <summary>
        ''' The reference-line aesthetics are the only position-style entries that default to False
        ''' in this group.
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
        Public g_isAES_heigth As Boolean = False
        Public g_isAES_radius As Boolean = False
        ''' <summary>
        ''' conds defaults to True even though it sits among the appearance flags that default to
        ''' False.
        ''' </summary>
        Public g_isAES_conds As Boolean = True
        Public g_isAES_rel_min_height As Boolean = False
        Public g_isAES_scale As Boolean = False
        Public g_isAES_min_height As Boolean = False
        Public g_isAES_min_width As Boolean = False
        Public g_isAES_area As Boolean = True
        Public g_isAES_subgroup As Boolean = True

        ''' <summary>
        ''' Every g_isUsed_* flag starts False, so a new stat_geom marks no aesthetic as in use
        ''' until code sets the matching flag.
        ''' </summary>
        Public g_isUsed_sample As Boolean = False
        Public g_isUsed_group As Boolean = False
        Public g_isUsed_x As Boolean = False
        Public g_isUsed_x0 As Boolean = False
        Public g_isUsed_y0 As Boolean = False
        Public g_isUsed_r As Boolean = False
        Public g_isUsed_r0 As Boolean = False
        Public g_isUsed_explode As Boolean = False
        Public g_isUsed_start As Boolean = False
        Public g_isUsed_end As Boolean = False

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
        Public g_isUsed_heigth As Boolean = False
        Public g_isUsed_radius As Boolean = False
        Public g_isUsed_conds As Boolean = False
        Public g_isUsed_rel_min_height As Boolean = False
        Public g_isUsed_scale As Boolean = False
        Public g_isUsed_min_height As Boolean = False
        ''' <summary>
        ''' Declared with a capital G, yet because names are case-insensitive it is the same member
        ''' any caller writes as g_isUsed_min_width.
        ''' </summary>
        Public G_isUsed_min_width As Boolean = False
        Public g_isUsed_area As Boolean = False
        Public g_isUsed_subgroup As Boolean = False


        ''' <summary>
        ''' Only the name is set here, through the Name member, so any logic in that member runs on
        ''' construction. All value fields stay Nothing and all flags keep the defaults declared
        ''' above.
        ''' </summary>
        Public Sub New(ByVal _Name As String)
            Me.Name = _Name
        End Sub

    End Class

End Class
