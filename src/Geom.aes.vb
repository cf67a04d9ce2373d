' Holds one layer's aesthetic settings as R expression text and turns them into argument text for
' a ggplot2 layer call. An empty string means a setting is unset. SetAESVisibility derives the
' g_isUsed flags from Name. The g_isAES flags then decide, for each setting, whether
' GetAESProperties emits it as a mapping or GetNonAESProperties emits it as a fixed parameter.
' Both getters return "name=value, " pieces with a trailing comma and space, so the caller must
' join or trim them. DataFinal supplies the data argument and wraps it in subset() when a filter
' is set.
Partial Public Class DataClass
    Partial Public Class geom_aes
        ''' <summary>
        ''' Late-bound link to the owning layer, whose own parent exposes IsInteractive. The getters
        ''' and SetAESVisibility reach the plot through it.
        ''' </summary>
        Public parent As Object
        ''' <summary>
        ''' Each string field below is inserted verbatim into the generated call, so it must already
        ''' be valid R text. An empty string leaves the argument out.
        ''' </summary>
        Public group As String
        Public sample As String
        Public x As String
        Public x0 As String
        Public y0 As String
        Public r As String
        Public r0 As String
        Public explode As String
        Public start As String
        ''' <summary>
        ''' Named with a leading underscore because End is a keyword. The getters emit it as "end=".
        ''' </summary>
        Public _end As String
        Public xend As String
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
        ''' <summary>
        ''' Emitted only when Name is "map", because SetAESVisibility clears the map and mapId flags
        ''' for every other name.
        ''' </summary>
        Public map As String
        ''' <summary>
        ''' Emitted as "map_id=", not "mapId=".
        ''' </summary>
        Public mapId As String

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
        Public weight As String
        Public width As String
        Public height As String
        Public radius As String
        Public area As String
        Public subgroup As String
        Public conds As String
        Public scale As String
        Public rel_min_height As String
        ''' <summary>
        ''' Emitted as "min_height=", so only the field name carries this spelling.
        ''' </summary>
        Public min_heigth As String
        Public min_width As String

        ''' <summary>
        ''' The three i-prefixed fields are emitted as frame, text and ids, and only when the plot
        ''' is interactive.
        ''' </summary>
        Public iframe As String
        Public itext As String
        Public iids As String


        ''' <summary>
        ''' Raw R condition text used by DataFinal. It may span several lines as typed.
        ''' </summary>
        Public Overloads Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property

        Public Overloads Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' If Data Filter specified then make new datasource
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                ' In VB, Nothing compares equal to "", so an unset filter also returns the plain
                ' data name.
                If DataFilter = "" Then
                    Return m_Data
                Else
                    ' Only CR LF pairs are flattened to spaces, so the condition stays on one line
                    ' of the call. For example, Data "mtcars" with the filter "cyl == 4" gives
                    ' "subset(mtcars, cyl == 4)". A bare LF is left as is.
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(Chr(13) & Chr(10), " ") & ")"
                End If
            End Get
        End Property


        ''' <summary>
        ''' Builds the text that goes inside aes(). A setting is added when it is non-empty, used by
        ''' the current geom and, for most settings, marked as a mapping. group, x, xend, xmax,
        ''' xmin, y, yend, ymax, ymin, z and sample have no g_isAES test, so they always land here
        ''' when used. For example, x "wt", y "mpg" and a mapped colour "cyl" give "x=wt, y=mpg,
        ''' colour=cyl, ".
        ''' </summary>
        Public Function GetAESProperties() As String

            Dim res As String = ""
            If Not group = "" And g_isUsed_group Then res += "group=" & group & ", "
            If Not x = "" And g_isUsed_x Then
                ' Mosaic layers take x wrapped in product(). For example, x "cyl" becomes
                ' "x=product(cyl), ".
                If Name = "mosaic" Then
                    res &= "x=product(" & x & "), "
                Else
                    res &= "x=" & x & ", "
                End If
            End If
            If Not xend = "" And g_isUsed_xend Then res += "xend=" & xend & ", "
            If Not x0 = "" And g_isUsed_x0 And g_isAES_x0 Then res &= "x0=" & x0 & ", "
            If Not y0 = "" And g_isUsed_y0 And g_isAES_y0 Then res &= "y0=" & y0 & ", "

            If Not r = "" And g_isUsed_r And g_isAES_r Then res += "r=" & r & ", "
            If Not explode = "" And g_isUsed_explode And g_isAES_explode Then res += "explode=" & explode & ", "
            If Not r0 = "" And g_isUsed_r0 And g_isAES_r0 Then res += "r0=" & r0 & ", "
            If Not start = "" And g_isUsed_start And g_isAES_start Then res += "start=" & start & ", "
            If Not _end = "" And g_isUsed_end And g_isAES_end Then res += "end=" & _end & ", "

            If Not xmax = "" And g_isUsed_xmax Then res += "xmax=" & xmax & ", "
            If Not xmin = "" And g_isUsed_xmin Then res += "xmin=" & xmin & ", "

            If Not y = "" And g_isUsed_y Then res += "y=" & y & ", "
            If Not yend = "" And g_isUsed_yend Then res += "yend=" & yend & ", "
            If Not ymax = "" And g_isUsed_ymax Then res += "ymax=" & ymax & ", "
            If Not ymin = "" And g_isUsed_ymin Then res += "ymin=" & ymin & ", "
            If Not z = "" And g_isUsed_z Then res += "z=" & z & ", "

            If Not map = "" And g_isUsed_map And g_isAES_map Then res += "map=" & map & ", "
            If Not mapId = "" And g_isUsed_mapId And g_isAES_mapId Then res += "map_id=" & mapId & ", "

            If Not sample = "" And g_isUsed_sample Then res += "sample=" & sample & ", "
            If Not area = "" And g_isUsed_area And g_isAES_area Then res &= "area=" & area & ", "
            If Not subgroup = "" And g_isUsed_subgroup And g_isAES_subgroup Then res &= "subgroup=" & subgroup & ", "
            If Not conds = "" And g_isUsed_conds And g_isAES_conds Then res &= "conds=" & conds & ", "

            If Not xintercept = "" And g_isUsed_xintercept And g_isAES_xintercept Then res &= "xintercept=" & xintercept & ", "
            If Not yintercept = "" And g_isUsed_yintercept And g_isAES_yintercept Then res &= "yintercept=" & yintercept & ", "
            If Not slope = "" And g_isUsed_slope And g_isAES_slope Then res &= "slope=" & slope & ", "
            If Not intercept = "" And g_isUsed_intercept And g_isAES_intercept Then res &= "intercept=" & intercept & ", "

            If Not lower = "" And g_isUsed_lower And g_isAES_lower Then res += "lower=" & lower & ", "
            If Not middle = "" And g_isUsed_middle And g_isAES_middle Then res += "middle=" & middle & ", "
            If Not upper = "" And g_isUsed_upper And g_isAES_upper Then res += "upper=" & upper & ", "

            If Not alpha = "" And g_isUsed_alpha And g_isAES_alpha Then res += "alpha=" & alpha & ", "
            ' The flag pair is spelled color, but the argument is emitted as colour.
            If Not colour = "" And g_isUsed_color And g_isAES_color Then res += "colour=" & colour & ", "
            If Not fill = "" And g_isUsed_fill And g_isAES_fill Then res += "fill=" & fill & ", "

            If Not size = "" And g_isUsed_size And g_isAES_size Then res += "size=" & size & ", "
            If Not stroke = "" And g_isUsed_stroke And g_isAES_stroke Then res += "stroke=" & stroke & ", "
            If Not lineheight = "" And g_isUsed_lineheight And g_isAES_lineheight Then res += "lineheight=" & lineheight & ", "
            If Not shape = "" And g_isUsed_shape And g_isAES_shape Then res += "shape=" & shape & ", "
            If Not linetype = "" And g_isUsed_linetype And g_isAES_linetype Then res += "linetype=" & linetype & ", "
            If Not label = "" And g_isUsed_label And g_isAES_label Then res += "label=" & label & ", "
            If Not family = "" And g_isUsed_family And g_isAES_family Then res += "family=" & family & ", "
            If Not fontface = "" And g_isUsed_fontface And g_isAES_fontface Then res += "fontface=" & fontface & ", "
            If Not hjust = "" And g_isUsed_hjust And g_isAES_hjust Then res += "hjust=" & hjust & ", "
            If Not vjust = "" And g_isUsed_vjust And g_isAES_vjust Then res += "vjust=" & vjust & ", "
            If Not angle = "" And g_isUsed_angle And g_isAES_angle Then res += "angle=" & angle & ", "
            ' The flags use the weigth spelling, while the emitted argument is "weight=".
            If Not weight = "" And g_isUsed_weigth And g_isAES_weigth Then res += "weight=" & weight & ", "
            If Not width = "" And g_isUsed_width And g_isAES_width Then res += "width=" & width & ", "
            If Not height = "" And g_isUsed_height And g_isAES_height Then res += "height=" & height & ", "
            If Not radius = "" And g_isUsed_radius And g_isAES_radius Then res += "radius=" & radius & ", "

            ' Unlike SetAESVisibility, this reads parent.parent without a Nothing check. Both
            ' links must be set before this method is called.
            If parent.parent.IsInteractive Then
                If Not iframe = "" And g_isUsed_frame And g_isAES_frame Then res &= "frame=" & iframe & ", "
                If Not itext = "" And g_isUsed_text And g_isAES_text Then res &= "text=" & itext & ", "
                If Not iids = "" And g_isUsed_ids And g_isAES_ids Then res &= "ids=" & iids & ", "
            End If

            ' The result keeps its trailing ", " and is empty when nothing qualifies.
            Return res
        End Function
        ''' <summary>
        ''' Counterpart of GetAESProperties for fixed parameters written outside aes(). For every
        ''' setting tested in both methods, the conditions differ only by Not g_isAES, so a used,
        ''' non-empty setting lands in exactly one of the two outputs. Values are inserted as typed,
        ''' so a fixed text value such as a colour name must carry its own quotes.
        ''' </summary>
        Public Function GetNonAESProperties() As String

            Dim res As String = ""

            If Not map = "" And g_isUsed_map And Not g_isAES_map Then res += "map=" & map & ", "
            If Not mapId = "" And g_isUsed_mapId And Not g_isAES_mapId Then res += "map_id=" & mapId & ", "
            If Not x0 = "" And g_isUsed_x0 And Not g_isAES_x0 Then res &= "x0=" & x0 & ", "
            If Not y0 = "" And g_isUsed_y0 And Not g_isAES_y0 Then res &= "y0=" & y0 & ", "

            If Not r = "" And g_isUsed_r And Not g_isAES_r Then res += "r=" & r & ", "
            If Not explode = "" And g_isUsed_explode And Not g_isAES_explode Then res += "explode=" & explode & ", "
            If Not r0 = "" And g_isUsed_r0 And Not g_isAES_r0 Then res += "r0=" & r0 & ", "

            If Not start = "" And g_isUsed_start And Not g_isAES_start Then res += "start=" & start & ", "
            If Not _end = "" And g_isUsed_end And Not g_isAES_end Then res += "end=" & _end & ", "

            If Not xintercept = "" And g_isUsed_xintercept And Not g_isAES_xintercept Then res &= "xintercept=" & xintercept & ", "
            If Not yintercept = "" And g_isUsed_yintercept And Not g_isAES_yintercept Then res &= "yintercept=" & yintercept & ", "
            If Not slope = "" And g_isUsed_slope And Not g_isAES_slope Then res &= "slope=" & slope & ", "
            If Not intercept = "" And g_isUsed_intercept And Not g_isAES_intercept Then res &= "intercept=" & intercept & ", "
            If Not area = "" And g_isUsed_area And Not g_isAES_area Then res &= "area=" & area & ", "
            If Not subgroup = "" And g_isUsed_subgroup And Not g_isAES_subgroup Then res &= "subgroup=" & subgroup & ", "
            If Not conds = "" And g_isUsed_conds And Not g_isAES_conds Then res &= "conds=" & conds & ", "
            ' scale, rel_min_height, min_height and min_width appear only in this method. When
            ' their g_isAES flag is true, they are emitted nowhere.
            If Not scale = "" And g_isUsed_scale And Not g_isAES_scale Then res &= "scale=" & scale & ", "
            If Not rel_min_height = "" And g_isUsed_rel_min_height And Not g_isAES_rel_min_height Then res &= "rel_min_height=" & rel_min_height & ", "
            If Not min_heigth = "" And g_isUsed_min_height And Not g_isAES_min_height Then res &= "min_height=" & min_heigth & ", "
            ' VB identifiers ignore case, so g_isUSed_min_width is the same flag that
            ' SetAESVisibility assigns.
            If Not min_width = "" And g_isUSed_min_width And Not g_isAES_min_width Then res &= "min_width=" & min_width & ", "

            If Not lower = "" And g_isUsed_lower And Not g_isAES_lower Then res += "lower=" & lower & ", "
            If Not middle = "" And g_isUsed_middle And Not g_isAES_middle Then res += "middle=" & middle & ", "
            If Not upper = "" And g_isUsed_upper And Not g_isAES_upper Then res += "upper=" & upper & ", "

            If Not alpha = "" And g_isUsed_alpha And Not g_isAES_alpha Then res += "alpha=" & alpha & ", "
            If Not colour = "" And g_isUsed_color And Not g_isAES_color Then res += "colour=" & colour & ", "
            If Not fill = "" And g_isUsed_fill And Not g_isAES_fill Then res += "fill=" & fill & ", "
            If Not size = "" And g_isUsed_size And Not g_isAES_size Then res += "size=" & size & ", "
            If Not stroke = "" And g_isUsed_stroke And Not g_isAES_stroke Then res += "stroke=" & stroke & ", "
            If Not lineheight = "" And g_isUsed_lineheight And Not g_isAES_lineheight Then res += "lineheight=" & lineheight & ", "
            If Not shape = "" And g_isUsed_shape And Not g_isAES_shape Then res += "shape=" & shape & ", "
            If Not linetype = "" And g_isUsed_linetype And Not g_isAES_linetype Then res += "linetype=" & linetype & ", "
            If Not label = "" And g_isUsed_label And Not g_isAES_label Then res += "label=" & label & ", "
            ' Only family is quoted here, because a fixed font family is a string literal. In
            ' aes() it stays an expression. For example, serif becomes family="serif".
            If Not family = "" And g_isUsed_family And Not g_isAES_family Then res += "family=" & Chr(34) & family & Chr(34) & ", "
            If Not fontface = "" And g_isUsed_fontface And Not g_isAES_fontface Then res += "fontface=" & fontface & ", "
            If Not hjust = "" And g_isUsed_hjust And Not g_isAES_hjust Then res += "hjust=" & hjust & ", "
            If Not vjust = "" And g_isUsed_vjust And Not g_isAES_vjust Then res += "vjust=" & vjust & ", "
            If Not angle = "" And g_isUsed_angle And Not g_isAES_angle Then res += "angle=" & angle & ", "
            If Not weight = "" And g_isUsed_weigth And Not g_isAES_weigth Then res += "weight=" & weight & ", "

            If Not width = "" And g_isUsed_width And Not g_isAES_width Then res += "width=" & width & ", "
            If Not height = "" And g_isUsed_height And Not g_isAES_height Then res += "height=" & height & ", "
            If Not radius = "" And g_isUsed_radius And Not g_isAES_radius Then res += "radius=" & radius & ", "

            If parent.parent.IsInteractive Then
                ' Same interactive gate as in GetAESProperties. Here it selects the three settings
                ' marked as fixed values.
                If Not iframe = "" And g_isUsed_frame And Not g_isAES_frame Then res &= "frame=" & iframe & ", "
                If Not itext = "" And g_isUsed_text And Not g_isAES_text Then res &= "text=" & itext & ", "
                If Not iids = "" And g_isUsed_ids And Not g_isAES_ids Then res &= "ids=" & iids & ", "
            End If

            ' Like GetAESProperties, the result keeps its trailing ", " and may be empty.
            Return res
        End Function

        ''' <summary>
        ''' Sets every g_isUsed flag from Name. The table is stat_geom's Name setter
        ''' (src/DataClass.18.vb), read through a stat_geom with none of its is_*_Applied
        ''' overrides; a name only geom layers pass is read as the stat name with the same
        ''' aesthetics, and the aesthetics only geoms take are added after. frame, text and ids
        ''' follow the plot's IsInteractive. Called by the constructor and again whenever the plot's
        ''' IsInteractive is set. g_isAES flags are left alone, so a user's choice between mapping
        ''' and fixed value survives.
        ''' </summary>
        Public Sub SetAESVisibility()
            ' A throwaway stat_geom serves only as a lookup of flags by name and is discarded
            ' after the copy.
            Dim t As New stat_geom("") With {.is_X_Applied = False, .is_group_applied = False}
            Select Case Name
                ' These names pass a stat name that has the same aesthetics. A name without a case
                ' passes unchanged.
                Case "beeswarm", "quasirandom" : t.Name = "point"
                Case "rangeframe" : t.Name = "line"
                Case "bind2d" : t.Name = "bin_2d" ' the name geom_bin2d passes
                Case "col" : t.Name = "area" ' a bar drawn from given y values
                Case "mark_hull" : t.Name = "mark_rect"
                Case "tufteboxplot" : t.Name = "boxplot"
                Case Else : t.Name = Name
            End Select
            ' Every shared flag is copied, so flags left over from a previous Name are overwritten
            ' rather than merged.
            g_isUsed_group = t.g_isUsed_group : g_isUsed_x = t.g_isUsed_x : g_isUsed_x0 = t.g_isUsed_x0 : g_isUsed_y0 = t.g_isUsed_y0
            g_isUsed_r = t.g_isUsed_r : g_isUsed_explode = t.g_isUsed_explode : g_isUsed_r0 = t.g_isUsed_r0 : g_isUsed_start = t.g_isUsed_start
            g_isUsed_end = t.g_isUsed_end : g_isUsed_xend = t.g_isUsed_xend : g_isUsed_xmax = t.g_isUsed_xmax : g_isUsed_xmin = t.g_isUsed_xmin
            g_isUsed_xintercept = t.g_isUsed_xintercept : g_isUsed_yintercept = t.g_isUsed_yintercept : g_isUsed_slope = t.g_isUsed_slope
            g_isUsed_intercept = t.g_isUsed_intercept : g_isUsed_y = t.g_isUsed_y : g_isUsed_yend = t.g_isUsed_yend : g_isUsed_ymax = t.g_isUsed_ymax
            g_isUsed_ymin = t.g_isUsed_ymin : g_isUsed_z = t.g_isUsed_z : g_isUsed_lower = t.g_isUsed_lower : g_isUsed_middle = t.g_isUsed_middle
            g_isUsed_upper = t.g_isUsed_upper : g_isUsed_alpha = t.g_isUsed_alpha : g_isUsed_color = t.g_isUsed_color : g_isUsed_fill = t.g_isUsed_fill
            g_isUsed_size = t.g_isUsed_size : g_isUsed_stroke = t.g_isUsed_stroke : g_isUsed_lineheight = t.g_isUsed_lineheight : g_isUsed_shape = t.g_isUsed_shape
            g_isUsed_linetype = t.g_isUsed_linetype : g_isUsed_label = t.g_isUsed_label : g_isUsed_family = t.g_isUsed_family : g_isUsed_fontface = t.g_isUsed_fontface
            g_isUsed_hjust = t.g_isUsed_hjust : g_isUsed_vjust = t.g_isUsed_vjust : g_isUsed_angle = t.g_isUsed_angle : g_isUsed_weigth = t.g_isUsed_weigth
            ' height reads the stat_geom member spelled heigth. Renaming either side breaks this
            ' copy.
            g_isUsed_width = t.g_isUsed_width : g_isUsed_height = t.g_isUsed_heigth : g_isUsed_radius = t.g_isUsed_radius : g_isUsed_scale = t.g_isUsed_scale
            ' t.G_isUsed_min_width is the same member as g_isUsed_min_width, because VB
            ' identifiers ignore case.
            g_isUsed_min_height = t.g_isUsed_min_height : g_isUSed_min_width = t.G_isUsed_min_width : g_isUsed_rel_min_height = t.g_isUsed_rel_min_height
            g_isUsed_area = t.g_isUsed_area : g_isUsed_subgroup = t.g_isUsed_subgroup : g_isUsed_conds = t.g_isUsed_conds
            ' sample, map and mapId are reset here so that the geom-only cases below start from
            ' False. After a change of Name, map flags from the earlier name do not linger.
            g_isUsed_sample = False : g_isUsed_map = False : g_isUsed_mapId = False

            ' Aesthetics only geom layers take.
            Select Case Name
                Case "boxplot", "tufteboxplot" ' y, the value the box is computed from
                    ' Boxplots always expose y, whatever the borrowed stat table says.
                    g_isUsed_y = True
                Case "map" ' map and map_id, which geom_map needs
                    g_isUsed_map = True : g_isUsed_mapId = True
                Case "mosaic" ' ggmosaic takes x=product(...), conds, fill and weight
                    ' Besides x, conds, fill and weight, mosaic also turns on alpha, colour,
                    ' linetype and size.
                    g_isUsed_x = True : g_isUsed_conds = True : g_isUsed_fill = True : g_isUsed_weigth = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
            End Select

            ' frame, text and ids exist only for plotly output. parent is the layer and
            ' parent.parent its Plot; either can be missing when the layer is built on its own,
            ' and then the three stay off.
            Dim isInteractive As Boolean = False
            ' AndAlso stops before parent.parent is read when parent is Nothing. A plain And would
            ' evaluate both sides and fail on the null link.
            If Not IsNothing(parent) AndAlso Not IsNothing(parent.parent) Then isInteractive = parent.parent.IsInteractive
            ' The three plotly flags always match interactivity. Their g_isAES flags still decide
            ' which getter emits them.
            g_isUsed_frame = isInteractive : g_isUsed_text = isInteractive : g_isUsed_ids = isInteractive
        End Sub

    End Class
End Class
