' Turns the geom's stored aesthetic values into comma-separated name=value text in three views
' over the same fields: the mapped entries, the fixed (non-mapped) entries, and every used entry
' regardless of mapping. Each entry needs a non-empty value and its g_isUsed flag. The mapped and
' fixed views further split entries by their g_isAES flag. group, x, xend, xmin, xmax, y, yend,
' ymin, ymax, z and sample have no g_isAES test, so they appear only in GetAESProperties and
' GetAllProperties. None of the three methods changes state, so they can be called in any order
' and repeatedly.
Partial Public Class DataClass
    Partial Public Class stat_geom

        ''' <summary>
        ''' Builds the text for the mapped entries. Each test joins its conditions with And, which
        ''' in Visual Basic evaluates every operand. A field that is Nothing compares equal to "",
        ''' so it is skipped like an empty one. Every appended piece ends with ", ", so the result
        ''' is either "" or ends in a comma and space. For example, x = "displ" and colour =
        ''' "class", both used and with g_isAES_color True, give "x=displ, colour=class, ". The
        ''' output follows the order of the tests, not the order in which the values were set.
        ''' </summary>
        Function GetAESProperties() As String
            Dim ResStr As String = ""

            'Additional Properties
            If group <> "" And g_isUsed_group = True Then ResStr += "group=" & group & ", "
            ' x and the entries after it up to sample need only their used flag here, so they are
            ' emitted whatever their g_isAES flag holds.
            If x <> "" And g_isUsed_x = True Then ResStr += "x=" & x & ", "
            ' xend comes right after x in this method but after end in GetAllProperties, so the
            ' two methods can put the same entries in a different order.
            If xend <> "" And g_isUsed_xend = True Then ResStr += "xend=" & xend & ", "
            If x0 <> "" And g_isUsed_x0 = True Then ResStr += "x0=" & x0 & ", "
            If y0 <> "" And g_isUsed_y0 = True Then ResStr += "y0=" & y0 & ", "
            If r <> "" And g_isUsed_r = True Then ResStr += "r=" & r & ", "
            If r0 <> "" And g_isUsed_r0 = True Then ResStr += "r0=" & r0 & ", "
            If explode <> "" And g_isUsed_explode = True Then ResStr += "explode=" & explode & ", "
            If start <> "" And g_isUsed_start = True Then ResStr += "start=" & start & ", "
            ' The field _end carries a leading underscore, but the emitted key is plain end.
            If _end <> "" And g_isUsed_end = True Then ResStr += "end=" & _end & ", "
            If xmax <> "" And g_isUsed_xmax = True Then ResStr += "xmax=" & xmax & ", "
            If xmin <> "" And g_isUsed_xmin = True Then ResStr += "xmin=" & xmin & ", "
            If y <> "" And g_isUsed_y = True Then ResStr += "y=" & y & ", "
            If yend <> "" And g_isUsed_yend = True Then ResStr += "yend=" & yend & ", "
            If ymax <> "" And g_isUsed_ymax = True Then ResStr += "ymax=" & ymax & ", "
            If ymin <> "" And g_isUsed_ymin = True Then ResStr += "ymin=" & ymin & ", "
            If z <> "" And g_isUsed_z = True Then ResStr += "z=" & z & ", "
            If sample <> "" And g_isUsed_sample = True Then ResStr += "sample=" & sample & ", "
            ' From conds on, an entry also needs g_isAES True. This is the exact opposite of its
            ' test in GetNonAESProperties, so such an entry lands in one of the two lists and
            ' never in both.
            If conds <> "" And g_isUsed_conds = True And g_isAES_conds = True Then ResStr += "conds=" & conds & ", "
            If rel_min_height <> "" And g_isUsed_rel_min_height = True And g_isAES_rel_min_height = True Then ResStr += "rel_min_height=" & rel_min_height & ", "
            If scale <> "" And g_isUsed_scale = True And g_isAES_scale = True Then ResStr += "scale=" & scale & ", "
            If min_height <> "" And g_isUsed_min_height = True And g_isAES_min_height = True Then ResStr += "min_height=" & min_height & ", "
            ' G_isUsed_min_width differs from the other flag names only in letter case. Visual
            ' Basic identifiers are case-insensitive, so it binds to the member of that name
            ' whatever its declared casing.
            If min_width <> "" And G_isUsed_min_width = True And g_isAES_min_width = True Then ResStr += "min_width=" & min_width & ", "
            If area <> "" And g_isUsed_area = True And g_isAES_area = True Then ResStr += "area=" & area & ", "
            If subgroup <> "" And g_isUsed_subgroup = True And g_isAES_subgroup = True Then ResStr += "subgroup=" & subgroup & ", "
            If xintercept <> "" And g_isUsed_xintercept = True And g_isAES_xintercept = True Then ResStr += "xintercept=" & xintercept & ", "
            If yintercept <> "" And g_isUsed_yintercept = True And g_isAES_yintercept = True Then ResStr += "yintercept=" & yintercept & ", "
            If slope <> "" And g_isUsed_slope = True And g_isAES_slope = True Then ResStr += "slope=" & slope & ", "
            If intercept <> "" And g_isUsed_intercept = True And g_isAES_intercept = True Then ResStr += "intercept=" & intercept & ", "
            If lower <> "" And g_isUsed_lower = True And g_isAES_lower = True Then ResStr += "lower=" & lower & ", "
            If middle <> "" And g_isUsed_middle = True And g_isAES_middle = True Then ResStr += "middle=" & middle & ", "
            If upper <> "" And g_isUsed_upper = True And g_isAES_upper = True Then ResStr += "upper=" & upper & ", "
            If alpha <> "" And g_isUsed_alpha = True And g_isAES_alpha = True Then ResStr += "alpha=" & alpha & ", "
            ' The key is spelled colour, but its flags are g_isUsed_color and g_isAES_color, so a
            ' rename has to keep the value and both flags paired.
            If colour <> "" And g_isUsed_color = True And g_isAES_color = True Then ResStr += "colour=" & colour & ", "
            If fill <> "" And g_isUsed_fill = True And g_isAES_fill = True Then ResStr += "fill=" & fill & ", "
            If size <> "" And g_isUsed_size = True And g_isAES_size = True Then ResStr += "size=" & size & ", "
            If stroke <> "" And g_isUsed_stroke = True And g_isAES_stroke = True Then ResStr += "stroke=" & stroke & ", "
            If lineheight <> "" And g_isUsed_lineheight = True And g_isAES_lineheight = True Then ResStr += "lineheight=" & lineheight & ", "
            If shape <> "" And g_isUsed_shape = True And g_isAES_shape = True Then ResStr += "shape=" & shape & ", "
            If linetype <> "" And g_isUsed_linetype = True And g_isAES_linetype = True Then ResStr += "linetype=" & linetype & ", "
            If label <> "" And g_isUsed_label = True And g_isAES_label = True Then ResStr += "label=" & label & ", "
            ' family is the only value wrapped in double quotes: family = serif yields
            ' family="serif". Every other value, such as colour = red, is copied raw and must
            ' carry its own quotes if it is meant as a literal.
            If family <> "" And g_isUsed_family = True And g_isAES_family = True Then ResStr += "family=""" & family & """, "
            If fontface <> "" And g_isUsed_fontface = True And g_isAES_fontface = True Then ResStr += "fontface=" & fontface & ", "
            If hjust <> "" And g_isUsed_hjust = True And g_isAES_hjust = True Then ResStr += "hjust=" & hjust & ", "
            If vjust <> "" And g_isUsed_vjust = True And g_isAES_vjust = True Then ResStr += "vjust=" & vjust & ", "
            If angle <> "" And g_isUsed_angle = True And g_isAES_angle = True Then ResStr += "angle=" & angle & ", "
            ' The field weigth is written under the key weight, and heigth further down under
            ' height; only the emitted name differs from the field name.
            If weigth <> "" And g_isUsed_weigth = True And g_isAES_weigth = True Then ResStr += "weight=" & weigth & ", "
            If width <> "" And g_isUsed_width = True And g_isAES_width = True Then ResStr += "width=" & width & ", "
            If heigth <> "" And g_isUsed_heigth = True And g_isAES_heigth = True Then ResStr += "height=" & heigth & ", "
            ' radius is the last test, so a non-empty result always ends with the ", " of
            ' whichever entry matched last.
            If radius <> "" And g_isUsed_radius = True And g_isAES_radius = True Then ResStr += "radius=" & radius & ", "

            Return ResStr
        End Function
        ''' <summary>
        ''' Builds the text for fixed settings: each entry needs a non-empty value, its used flag
        ''' and g_isAES False. The same trailing ", " rule applies. With fill = "blue" used and
        ''' g_isAES_fill False, the result is "fill=blue, ", and GetAESProperties then leaves fill
        ''' out.
        ''' </summary>
        Function GetNonAESProperties() As String
            Dim ResStr As String = ""

            'Additional Properties
            If xintercept <> "" And g_isUsed_xintercept = True And g_isAES_xintercept = False Then ResStr += "xintercept=" & xintercept & ", "
            ' x0 through end follow xintercept here, and yintercept comes after them, so this list
            ' runs in a different order from the other two methods.
            If x0 <> "" And g_isUsed_x0 = True And g_isAES_x0 = False Then ResStr += "x0=" & x0 & ", "
            If y0 <> "" And g_isUsed_y0 = True And g_isAES_y0 = False Then ResStr += "y0=" & y0 & ", "
            If r <> "" And g_isUsed_r = True And g_isAES_r = False Then ResStr += "r=" & r & ", "
            If r0 <> "" And g_isUsed_r0 = True And g_isAES_r0 = False Then ResStr += "r0=" & r0 & ", "
            If explode <> "" And g_isUsed_explode = True And g_isAES_explode = False Then ResStr += "explode=" & explode & ", "
            If start <> "" And g_isUsed_start = True And g_isAES_start = False Then ResStr += "start=" & start & ", "
            If _end <> "" And g_isUsed_end = True And g_isAES_end = False Then ResStr += "end=" & _end & ", "
            If yintercept <> "" And g_isUsed_yintercept = True And g_isAES_yintercept = False Then ResStr += "yintercept=" & yintercept & ", "
            If slope <> "" And g_isUsed_slope = True And g_isAES_slope = False Then ResStr += "slope=" & slope & ", "
            If intercept <> "" And g_isUsed_intercept = True And g_isAES_intercept = False Then ResStr += "intercept=" & intercept & ", "
            ' conds through radius mirror the g_isAES True tests of GetAESProperties one for one,
            ' which keeps the mapped and fixed lists disjoint for these entries.
            If conds <> "" And g_isUsed_conds = True And g_isAES_conds = False Then ResStr += "conds=" & conds & ", "
            If rel_min_height <> "" And g_isUsed_rel_min_height = True And g_isAES_rel_min_height = False Then ResStr += "rel_min_height=" & rel_min_height & ", "
            If scale <> "" And g_isUsed_scale = True And g_isAES_scale = False Then ResStr += "scale=" & scale & ", "
            If min_height <> "" And g_isUsed_min_height = True And g_isAES_min_height = False Then ResStr += "min_height=" & min_height & ", "
            If min_width <> "" And G_isUsed_min_width = True And g_isAES_min_width = False Then ResStr += "min_width=" & min_width & ", "
            If area <> "" And g_isUsed_area = True And g_isAES_area = False Then ResStr += "area=" & area & ", "
            If subgroup <> "" And g_isUsed_subgroup = True And g_isAES_subgroup = False Then ResStr += "subgroup=" & subgroup & ", "
            If lower <> "" And g_isUsed_lower = True And g_isAES_lower = False Then ResStr += "lower=" & lower & ", "
            If middle <> "" And g_isUsed_middle = True And g_isAES_middle = False Then ResStr += "middle=" & middle & ", "
            If upper <> "" And g_isUsed_upper = True And g_isAES_upper = False Then ResStr += "upper=" & upper & ", "
            If alpha <> "" And g_isUsed_alpha = True And g_isAES_alpha = False Then ResStr += "alpha=" & alpha & ", "
            If colour <> "" And g_isUsed_color = True And g_isAES_color = False Then ResStr += "colour=" & colour & ", "
            If fill <> "" And g_isUsed_fill = True And g_isAES_fill = False Then ResStr += "fill=" & fill & ", "
            If size <> "" And g_isUsed_size = True And g_isAES_size = False Then ResStr += "size=" & size & ", "
            If stroke <> "" And g_isUsed_stroke = True And g_isAES_stroke = False Then ResStr += "stroke=" & stroke & ", "
            If lineheight <> "" And g_isUsed_lineheight = True And g_isAES_lineheight = False Then ResStr += "lineheight=" & lineheight & ", "
            If shape <> "" And g_isUsed_shape = True And g_isAES_shape = False Then ResStr += "shape=" & shape & ", "
            If linetype <> "" And g_isUsed_linetype = True And g_isAES_linetype = False Then ResStr += "linetype=" & linetype & ", "
            If label <> "" And g_isUsed_label = True And g_isAES_label = False Then ResStr += "label=" & label & ", "
            ' family is quoted here too, so a value such as mono reads family="mono" in all three
            ' methods.
            If family <> "" And g_isUsed_family = True And g_isAES_family = False Then ResStr += "family=""" & family & """, "
            If fontface <> "" And g_isUsed_fontface = True And g_isAES_fontface = False Then ResStr += "fontface=" & fontface & ", "
            If hjust <> "" And g_isUsed_hjust = True And g_isAES_hjust = False Then ResStr += "hjust=" & hjust & ", "
            If vjust <> "" And g_isUsed_vjust = True And g_isAES_vjust = False Then ResStr += "vjust=" & vjust & ", "
            If angle <> "" And g_isUsed_angle = True And g_isAES_angle = False Then ResStr += "angle=" & angle & ", "
            ' weigth again goes out as weight, matching the key used by the other two methods.
            If weigth <> "" And g_isUsed_weigth = True And g_isAES_weigth = False Then ResStr += "weight=" & weigth & ", "
            If width <> "" And g_isUsed_width = True And g_isAES_width = False Then ResStr += "width=" & width & ", "
            If heigth <> "" And g_isUsed_heigth = True And g_isAES_heigth = False Then ResStr += "height=" & heigth & ", "
            If radius <> "" And g_isUsed_radius = True And g_isAES_radius = False Then ResStr += "radius=" & radius & ", "

            ' An empty string here means that no used, non-empty entry had its g_isAES flag set to
            ' False.
            Return ResStr
        End Function

        ''' <summary>
        ''' Builds one list of every used, non-empty entry with no g_isAES test. Any entry that
        ''' appears in GetAESProperties or GetNonAESProperties therefore appears here exactly once.
        ''' For example, x = "hwy" used and alpha = "0.5" used with g_isAES_alpha False give "x=hwy,
        ''' alpha=0.5, ", whereas GetAESProperties alone gives only "x=hwy, ".
        ''' </summary>
        Function GetAllProperties() As String
            Dim ResStr As String = ""

            'Additional Properties
            If group <> "" And g_isUsed_group = True Then ResStr += "group=" & group & ", "
            If x <> "" And g_isUsed_x = True Then ResStr += "x=" & x & ", "
            If x0 <> "" And g_isUsed_x0 = True Then ResStr += "x0=" & x0 & ", "
            If y0 <> "" And g_isUsed_y0 = True Then ResStr += "y0=" & y0 & ", "
            If r <> "" And g_isUsed_r = True Then ResStr += "r=" & r & ", "
            If r0 <> "" And g_isUsed_r0 = True Then ResStr += "r0=" & r0 & ", "
            If explode <> "" And g_isUsed_explode = True Then ResStr += "explode=" & explode & ", "
            If start <> "" And g_isUsed_start = True Then ResStr += "start=" & start & ", "
            If _end <> "" And g_isUsed_end = True Then ResStr += "end=" & _end & ", "
            ' xend is placed after end here rather than after x as in GetAESProperties, so output
            ' order is not shared across the methods.
            If xend <> "" And g_isUsed_xend = True Then ResStr += "xend=" & xend & ", "
            If xmax <> "" And g_isUsed_xmax = True Then ResStr += "xmax=" & xmax & ", "
            If xmin <> "" And g_isUsed_xmin = True Then ResStr += "xmin=" & xmin & ", "
            If y <> "" And g_isUsed_y = True Then ResStr += "y=" & y & ", "
            If yend <> "" And g_isUsed_yend = True Then ResStr += "yend=" & yend & ", "
            If ymax <> "" And g_isUsed_ymax = True Then ResStr += "ymax=" & ymax & ", "
            If ymin <> "" And g_isUsed_ymin = True Then ResStr += "ymin=" & ymin & ", "
            If z <> "" And g_isUsed_z = True Then ResStr += "z=" & z & ", "
            If sample <> "" And g_isUsed_sample = True Then ResStr += "sample=" & sample & ", "
            ' conds through radius keep only the used flag here. Flipping a g_isAES flag moves an
            ' entry between the other two methods but never changes this method's output.
            If conds <> "" And g_isUsed_conds = True Then ResStr += "conds=" & conds & ", "
            If rel_min_height <> "" And g_isUsed_rel_min_height = True Then ResStr += "rel_min_height=" & rel_min_height & ", "
            If scale <> "" And g_isUsed_scale = True Then ResStr += "scale=" & scale & ", "
            If min_height <> "" And g_isUsed_min_height = True Then ResStr += "min_height=" & min_height & ", "
            ' The mixed-case G_isUsed_min_width resolves case-insensitively, the same as in the
            ' other two methods.
            If min_width <> "" And G_isUsed_min_width = True Then ResStr += "min_width=" & min_width & ", "
            If area <> "" And g_isUsed_area = True Then ResStr += "area=" & area & ", "
            If subgroup <> "" And g_isUsed_subgroup = True Then ResStr += "subgroup=" & subgroup & ", "
            If xintercept <> "" And g_isUsed_xintercept = True Then ResStr += "xintercept=" & xintercept & ", "
            If yintercept <> "" And g_isUsed_yintercept = True Then ResStr += "yintercept=" & yintercept & ", "
            If slope <> "" And g_isUsed_slope = True Then ResStr += "slope=" & slope & ", "
            If intercept <> "" And g_isUsed_intercept = True Then ResStr += "intercept=" & intercept & ", "
            If lower <> "" And g_isUsed_lower = True Then ResStr += "lower=" & lower & ", "
            If middle <> "" And g_isUsed_middle = True Then ResStr += "middle=" & middle & ", "
            If upper <> "" And g_isUsed_upper = True Then ResStr += "upper=" & upper & ", "
            If alpha <> "" And g_isUsed_alpha = True Then ResStr += "alpha=" & alpha & ", "
            If colour <> "" And g_isUsed_color = True Then ResStr += "colour=" & colour & ", "
            If fill <> "" And g_isUsed_fill = True Then ResStr += "fill=" & fill & ", "
            If size <> "" And g_isUsed_size = True Then ResStr += "size=" & size & ", "
            If stroke <> "" And g_isUsed_stroke = True Then ResStr += "stroke=" & stroke & ", "
            If lineheight <> "" And g_isUsed_lineheight = True Then ResStr += "lineheight=" & lineheight & ", "
            If shape <> "" And g_isUsed_shape = True Then ResStr += "shape=" & shape & ", "
            If linetype <> "" And g_isUsed_linetype = True Then ResStr += "linetype=" & linetype & ", "
            If label <> "" And g_isUsed_label = True Then ResStr += "label=" & label & ", "
            ' The quoting of family matches the other builders, so joining or comparing their
            ' pieces gives the same text for this entry.
            If family <> "" And g_isUsed_family = True Then ResStr += "family=""" & family & """, "
            If fontface <> "" And g_isUsed_fontface = True Then ResStr += "fontface=" & fontface & ", "
            If hjust <> "" And g_isUsed_hjust = True Then ResStr += "hjust=" & hjust & ", "
            If vjust <> "" And g_isUsed_vjust = True Then ResStr += "vjust=" & vjust & ", "
            If angle <> "" And g_isUsed_angle = True Then ResStr += "angle=" & angle & ", "
            If weigth <> "" And g_isUsed_weigth = True Then ResStr += "weight=" & weigth & ", "
            If width <> "" And g_isUsed_width = True Then ResStr += "width=" & width & ", "
            If heigth <> "" And g_isUsed_heigth = True Then ResStr += "height=" & heigth & ", "
            ' As in the other builders, any non-empty result ends with ", " from the last matching
            ' entry.
            If radius <> "" And g_isUsed_radius = True Then ResStr += "radius=" & radius & ", "

            Return ResStr
        End Function

    End Class
End Class
