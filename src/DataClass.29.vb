' Nested classes that each hold the settings for one ggplot2 or ggforce plot term and turn them
' into R source text. Each stat class keeps its arguments as strings or Booleans. Its RCode getter
' joins them into a ggforce::stat_…(…) call that ends in " + " and a line break, so consecutive
' terms can be concatenated into one plot expression. Data and DataFilter meet in DataFinal to
' form the data= argument. The m_geom object supplies extra aesthetic and non-aesthetic fragments
' and the geom= name, and the position object supplies its own fragment. facet_grid stores grid
' facet settings together with the same Text, Image, IsEnabled and ToolTip members the stat
' classes expose.
Partial Public Class DataClass

    Partial Public Class stat_bspline

        Private m_IsEnabled As Boolean = True

        Private m_DataFilter As String = ""
        Private m_Data As String = ""

        Private m_x As String = ""
        ''' <summary>
        ''' Raw R expression written after y= inside aes(). It is inserted verbatim, so a column
        ''' name or expression must already be valid R. Empty leaves y out of the mapping.
        ''' </summary>
        Private m_y As String = ""
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        ''' <summary>
        ''' Each instance gets its own identity position object. RCode appends position.RCode as-is
        ''' and adds no separator of its own, so the n= argument that follows is joined directly
        ''' after whatever text that fragment yields.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the string arguments, this flag is always written, as either na.rm=TRUE or
        ''' na.rm=FALSE, so the generated call never relies on the R default.
        ''' </summary>
        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as a string rather than a Boolean so that empty can mean "omit show.legend". Any
        ''' other value is written unquoted, so it must already be R such as TRUE, FALSE or NA.
        ''' </summary>
        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        ''' <summary>
        ''' Always written as inherit.aes=TRUE or inherit.aes=FALSE. Because it is the last argument
        ''' RCode emits, the final trim always finds a ", " to remove.
        ''' </summary>
        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Held as text and emitted unquoted, so the default gives n=100 in the R call. An empty
        ''' string drops the argument and lets ggforce use its own default.
        ''' </summary>
        Private m_n As String = "100"
        Public Property n As String
            Get
                Return m_n
            End Get
            Set(value As String)
                m_n = value
            End Set
        End Property

        ''' <summary>
        ''' The default includes the quote marks, so RCode writes type="clamped". A replacement
        ''' value must carry its own quotes, because RCode adds none; setting it to empty omits
        ''' type= entirely.
        ''' </summary>
        Private m_type As String = """clamped"""
        Public Property type As String
            Get
                Return m_type
            End Get
            Set(value As String)
                m_type = value
            End Set
        End Property

        ''' <summary>
        ''' Names of the values the stat computes, in the ..name.. form that can be placed directly
        ''' into an aes() mapping. The list is created per instance and filled only by the
        ''' constructor.
        ''' </summary>
        Public ComputedVariables As List(Of String) = New List(Of String)

        ''' <summary>
        ''' Chooses a path geom and switches on only the x and y flags, leaving ymin, ymax and z
        ''' off. RCode later queries this geom object for its aesthetic and non-aesthetic fragments
        ''' and its name.
        ''' </summary>
        Sub New()
            m_geom = New stat_geom("path")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..index..")
        End Sub


        ''' <summary>
        ''' Builds the call in a fixed order: data, aes(…), the geom's non-aesthetic arguments,
        ''' geom=, the position fragment, n, type, na.rm, show.legend and inherit.aes. Every piece
        ''' ends in ", " so any piece can be skipped without breaking the list; only the last
        ''' separator is trimmed. Values are inserted without quoting or escaping.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim R As String = ""
                ' The ggforce:: prefix calls the function without attaching the package, so the
                ' generated script needs ggforce installed but not loaded with library().
                R &= "ggforce::stat_bspline("

                'Data
                If Data <> "" Then
                    ' DataFinal is written rather than Data so that a non-empty filter wraps the
                    ' data in subset(). The test is on Data, so a filter set without any data
                    ' produces no data= argument.
                    R &= "data=" & DataFinal & ", "
                End If

                'AES
                If (x <> "" Or y <> "" Or m_geom.GetAESProperties <> "") Then
                    ' Example: x "a", y "b" and no geom aesthetics give "aes(x=a, y=b, ", which
                    ' the trim turns into "aes(x=a, y=b" before ")," closes it.
                    Dim AES As String = "aes("
                    If x <> "" Then AES &= "x=" & x & ", "
                    If y <> "" Then AES &= "y=" & y & ", "
                    ' The geom's aesthetic fragment is appended raw, after x and y. The trim below
                    ' removes a trailing ", " only if the fragment ends that way.
                    If m_geom.GetAESProperties <> "" Then AES &= m_geom.GetAESProperties()
                    If AES.EndsWith(", ") Then AES = AES.Substring(0, AES.Length - 2)
                    ' This block runs only when at least one mapping exists, so an empty aes() is
                    ' never written.
                    AES &= "), "
                    R &= AES
                End If

                'Other properties
                If m_geom.GetNonAESProperties <> "" Then R &= m_geom.GetNonAESProperties()

                'Geom
                R &= "geom=" & Chr(34) & m_geom.Name & Chr(34) & ", "

                'Position
                R &= position.RCode

                'n
                If n <> "" Then R &= "n=" & n & ", "

                'type
                If type <> "" Then R &= "type=" & type & ", "

                'na.rm
                If na_rm = True Then R &= "na.rm=TRUE, " Else R &= "na.rm=FALSE, "

                'show.legend
                If show_legend <> "" Then R &= "show.legend=" & show_legend & ", "

                'inherit.aes
                If inherit_aes = True Then R &= "inherit.aes=TRUE, " Else R &= "inherit.aes=FALSE, "

                'Remove "," and add parenthesis
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                ' The tail always ends "…inherit.aes=TRUE, " (or FALSE). That is trimmed to
                ' "…inherit.aes=TRUE", and then ") + " and a CRLF are added so the next ggplot2
                ' term can follow on its own line.
                R &= ") + " & vbCrLf

                'Return
                Return R
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Settings for ggforce::stat_bspline_closed, drawn with a polygon geom. It follows the same
    ''' layout as stat_bspline but has no type argument. Being Serializable, its field values are
    ''' what gets stored when a plot is serialized.
    ''' </summary>
    <Serializable()> Public Class stat_bspline_closed
        Public parent As Plot
        ''' <summary>
        ''' Public so callers can edit the geom's settings directly. RCode reads GetAESProperties,
        ''' GetNonAESProperties and Name from it on every call.
        ''' </summary>
        Public m_geom As stat_geom

        ''' <summary>
        ''' Label for the menu entry; it matches the R function name that RCode emits.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "stat_bspline_closed"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' This is a WPF pack URI into the Norvetix assembly's resources. stat_circle,
                ' stat_sina and stat_delvor_summary return the same image.
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Only stored here; RCode does not consult it, so producing code does not depend on this
        ''' flag.
        ''' </summary>
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Create closed b-spline shapes"
            End Get
        End Property

        Private m_DataFilter As String = ""
        ''' <summary>
        ''' An R condition that becomes the second argument of subset(). It is inserted verbatim, so
        ''' it must be valid R that refers to columns of the data.
        ''' </summary>
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property
        Private m_Data As String = ""
        ''' <summary>
        ''' R expression naming the data frame. When empty, no data= argument is written and the
        ''' layer uses the plot's data.
        ''' </summary>
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' Example: Data "df" and DataFilter "grp == 1" give "subset(df, grp == 1)". With an empty
        ''' filter the result is just "df".
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                Dim m_Final As String
                If DataFilter = "" Then
                    m_Final = m_Data
                Else
                    ' Replacing CRLF with a space keeps a filter that was typed on several lines
                    ' on one line of R. Only the CR+LF pair is replaced, so a lone LF or CR stays
                    ' in the text.
                    m_Final = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                End If
                Return m_Final
            End Get
        End Property

        Private m_x As String = ""
        ''' <summary>
        ''' Raw R expression written after x= inside aes(); empty leaves x out of the mapping.
        ''' </summary>
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property
        Private m_y As String = ""
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        ''' <summary>
        ''' Each instance gets its own identity position object, whose RCode text is appended
        ''' verbatim before the n= argument.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Emitted unquoted as n=100 by default. Empty omits the argument.
        ''' </summary>
        Private m_n As String = "100"
        Public Property n As String
            Get
                Return m_n
            End Get
            Set(value As String)
                m_n = value
            End Set
        End Property

        ''' <summary>
        ''' Computed variable names in ..name.. form, filled once by the constructor. They are the
        ''' same three names as stat_bspline, including ..index...
        ''' </summary>
        Public ComputedVariables As List(Of String) = New List(Of String)

        ''' <summary>
        ''' Polygon rather than path, so the closed curve is drawn as a filled shape. The axis flags
        ''' and computed variables are set exactly as in stat_bspline.
        ''' </summary>
        Sub New()
            m_geom = New stat_geom("polygon")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..index..")
        End Sub

        ''' <summary>
        ''' Same argument order as stat_bspline, with the type argument left out. Only the last ", "
        ''' is trimmed before ") + " and a CRLF are added.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim R As String = ""
                ' Function name written with the ggforce:: prefix, as in the other stat classes.
                R &= "ggforce::stat_bspline_closed("

                'Data
                If Data <> "" Then
                    ' Uses DataFinal so that DataFilter takes effect, but only when Data itself is
                    ' non-empty.
                    R &= "data=" & DataFinal & ", "
                End If

                'AES
                If (x <> "" Or y <> "" Or m_geom.GetAESProperties <> "") Then
                    ' Example: only y "v" and no geom aesthetics give "aes(y=v, ", trimmed to
                    ' "aes(y=v" and then closed as "aes(y=v), ".
                    Dim AES As String = "aes("
                    If x <> "" Then AES &= "x=" & x & ", "
                    If y <> "" Then AES &= "y=" & y & ", "
                    If m_geom.GetAESProperties <> "" Then AES &= m_geom.GetAESProperties()
                    ' Removes the separator left by the last mapping, whichever of x, y or the
                    ' geom fragment came last.
                    If AES.EndsWith(", ") Then AES = AES.Substring(0, AES.Length - 2)
                    AES &= "), "
                    R &= AES
                End If

                'Other properties
                If m_geom.GetNonAESProperties <> "" Then R &= m_geom.GetNonAESProperties()

                'Geom
                R &= "geom=" & Chr(34) & m_geom.Name & Chr(34) & ", "

                'Position
                R &= position.RCode

                'n
                If n <> "" Then R &= "n=" & n & ", "

                'na.rm
                If na_rm = True Then R &= "na.rm=TRUE, " Else R &= "na.rm=FALSE, "

                'show.legend
                If show_legend <> "" Then R &= "show.legend=" & show_legend & ", "

                'inherit.aes
                If inherit_aes = True Then R &= "inherit.aes=TRUE, " Else R &= "inherit.aes=FALSE, "

                'Remove "," and add parenthesis
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                ' The trim always applies, because the inherit.aes piece is always written last
                ' with a trailing ", ".
                R &= ") + " & vbCrLf

                'Return
                Return R
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Settings for ggforce::stat_circle with a circle geom. It has no x or y properties of its
    ''' own, so every aesthetic mapping comes from the geom object.
    ''' </summary>
    <Serializable()> Public Class stat_circle
        Public parent As Plot
        ''' <summary>
        ''' Supplies all aesthetic mappings for this layer, since the class defines no x or y.
        ''' </summary>
        Public m_geom As stat_geom

        Public ReadOnly Property Text As String
            Get
                Return "stat_circle"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Circles based on center and radius"
            End Get
        End Property

        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property
        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property

        Public ReadOnly Property DataFinal As String
            Get
                Dim m_Final As String
                If DataFilter = "" Then
                    m_Final = m_Data
                Else
                    m_Final = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                End If
                Return m_Final
            End Get
        End Property

        ''' <summary>
        ''' Identity by default; its fragment is placed before n= with no separator added here.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 360, higher than the 100 used by the spline stats; emitted unquoted as
        ''' n=360, and empty omits it.
        ''' </summary>
        Private m_n As String = "360"
        Public Property n As String
            Get
                Return m_n
            End Get
            Set(value As String)
                m_n = value
            End Set
        End Property

        Public ComputedVariables As List(Of String) = New List(Of String)

        ''' <summary>
        ''' Only ..x.. and ..y.. are listed as computed values, with no ..index...
        ''' </summary>
        Sub New()
            m_geom = New stat_geom("circle")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
        End Sub

        ''' <summary>
        ''' Same structure as the other RCode getters, except that the aes() block depends on the
        ''' geom's aesthetic fragment alone.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim R As String = ""
                R &= "ggforce::stat_circle("

                'Data
                If Data <> "" Then
                    R &= "data=" & DataFinal & ", "
                End If

                'AES
                If (m_geom.GetAESProperties <> "") Then
                    ' Reached only when the geom reports aesthetics; otherwise no aes() is written
                    ' and the layer relies on inherited mappings when inherit.aes is TRUE.
                    Dim AES As String = "aes("
                    If m_geom.GetAESProperties <> "" Then AES &= m_geom.GetAESProperties()
                    If AES.EndsWith(", ") Then AES = AES.Substring(0, AES.Length - 2)
                    AES &= "), "
                    R &= AES
                End If

                'Other properties
                If m_geom.GetNonAESProperties <> "" Then R &= m_geom.GetNonAESProperties()

                'Geom
                R &= "geom=" & Chr(34) & m_geom.Name & Chr(34) & ", "

                'Position
                R &= position.RCode

                'n
                If n <> "" Then R &= "n=" & n & ", "

                'na.rm
                If na_rm = True Then R &= "na.rm=TRUE, " Else R &= "na.rm=FALSE, "

                'show.legend
                If show_legend <> "" Then R &= "show.legend=" & show_legend & ", "

                'inherit.aes
                If inherit_aes = True Then R &= "inherit.aes=TRUE, " Else R &= "inherit.aes=FALSE, "

                'Remove ","
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                ' The ") + " and CRLF ending matches the other terms, so the output can be
                ' concatenated directly with them.
                R &= ") + " & vbCrLf

                'Return
                Return R
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Settings for ggforce::stat_sina drawn with a point geom. Besides the common arguments it
    ''' carries the binning and density options listed below, which RCode emits after the position
    ''' fragment.
    ''' </summary>
    <Serializable()> Public Class stat_sina
        Public parent As Plot
        Public m_geom As stat_geom

        Public ReadOnly Property Text As String
            Get
                Return "stat_sina"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Sina plot"
            End Get
        End Property

        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property
        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property

        Public ReadOnly Property DataFinal As String
            Get
                Dim m_Final As String
                If DataFilter = "" Then
                    m_Final = m_Data
                Else
                    m_Final = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                End If
                Return m_Final
            End Get
        End Property

        Private m_x As String = ""
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property
        Private m_y As String = ""
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Written as binwidth= only when non-empty; the empty default leaves the choice to
        ''' ggforce.
        ''' </summary>
        Private m_binwidth As String = ""
        Public Property binwidth As String
            Get
                Return m_binwidth
            End Get
            Set(value As String)
                m_binwidth = value
            End Set
        End Property

        ''' <summary>
        ''' Number of bins, written unquoted when non-empty.
        ''' </summary>
        Private m_bins As String = ""
        Public Property bins As String
            Get
                Return m_bins
            End Get
            Set(value As String)
                m_bins = value
            End Set
        End Property

        ''' <summary>
        ''' Always emitted, as scale=TRUE or scale=FALSE, so the default writes scale=TRUE even
        ''' though the user never set it.
        ''' </summary>
        Private m_scale As Boolean = True
        Public Property scale As Boolean
            Get
                Return m_scale
            End Get
            Set(value As Boolean)
                m_scale = value
            End Set
        End Property

        ''' <summary>
        ''' The default carries its own quotes and becomes method="density". A replacement must
        ''' include quotes if it names a method, because RCode adds none.
        ''' </summary>
        Private m_method As String = """density"""
        Public Property method As String
            Get
                Return m_method
            End Get
            Set(value As String)
                m_method = value
            End Set
        End Property

        ''' <summary>
        ''' Written as maxwidth= only when non-empty.
        ''' </summary>
        Private m_maxwidth As String = ""
        Public Property maxwidth As String
            Get
                Return m_maxwidth
            End Get
            Set(value As String)
                m_maxwidth = value
            End Set
        End Property

        ''' <summary>
        ''' Text "1" by default, so adjust=1 is always written unless the value is cleared to empty.
        ''' </summary>
        Private m_adjust As String = "1"
        Public Property adjust As String
            Get
                Return m_adjust
            End Get
            Set(value As String)
                m_adjust = value
            End Set
        End Property

        ''' <summary>
        ''' Like adjust, this defaults to "1" and is written as bin_limit=1 unless cleared.
        ''' </summary>
        Private m_bin_limit As String = "1"
        Public Property bin_limit As String
            Get
                Return m_bin_limit
            End Get
            Set(value As String)
                m_bin_limit = value
            End Set
        End Property

        Public ComputedVariables As List(Of String) = New List(Of String)

        ''' <summary>
        ''' Point geom with x and y applied. The computed values listed are ..bin_counts.. and
        ''' ..scaled.., rather than x and y.
        ''' </summary>
        Sub New()
            m_geom = New stat_geom("point")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            ComputedVariables.Add("..bin_counts..")
            ComputedVariables.Add("..scaled..")
        End Sub

        ''' <summary>
        ''' Order after position: binwidth, bins, scale, method, maxwidth, adjust, bin_limit, then
        ''' na.rm, show.legend and inherit.aes. With defaults the tail reads "scale=TRUE,
        ''' method="density", adjust=1, bin_limit=1, na.rm=FALSE, inherit.aes=TRUE".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim R As String = ""
                R &= "ggforce::stat_sina("

                'Data
                If Data <> "" Then
                    R &= "data=" & DataFinal & ", "
                End If

                'AES
                If (x <> "" Or y <> "" Or m_geom.GetAESProperties <> "") Then
                    Dim AES As String = "aes("
                    If x <> "" Then AES &= "x=" & x & ", "
                    If y <> "" Then AES &= "y=" & y & ", "
                    If m_geom.GetAESProperties <> "" Then AES &= m_geom.GetAESProperties()
                    If AES.EndsWith(", ") Then AES = AES.Substring(0, AES.Length - 2)
                    AES &= "), "
                    R &= AES
                End If

                'Other properties
                If m_geom.GetNonAESProperties <> "" Then R &= m_geom.GetNonAESProperties()

                'Geom
                R &= "geom=" & Chr(34) & m_geom.Name & Chr(34) & ", "

                'Position
                R &= position.RCode

                'binwidth
                If binwidth <> "" Then R &= "binwidth=" & binwidth & ", "

                'bins
                If bins <> "" Then R &= "bins=" & bins & ", "

                'scale
                If scale = True Then R &= "scale=TRUE, " Else R &= "scale=FALSE, "

                'method
                If method <> "" Then R &= "method=" & method & ", "

                'maxwidth
                If maxwidth <> "" Then R &= "maxwidth=" & maxwidth & ", "

                'adjust
                If adjust <> "" Then R &= "adjust=" & adjust & ", "

                'bin_limit
                If bin_limit <> "" Then R &= "bin_limit=" & bin_limit & ", "

                'na.rm
                If na_rm = True Then R &= "na.rm=TRUE, " Else R &= "na.rm=FALSE, "

                'show.legend
                If show_legend <> "" Then R &= "show.legend=" & show_legend & ", "

                'inherit.aes
                If inherit_aes = True Then R &= "inherit.aes=TRUE, " Else R &= "inherit.aes=FALSE, "

                'Remove "," and add parenthesis
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                ' The final trim always removes the ", " after inherit.aes before the closing text
                ' is added.
                R &= ") + " & vbCrLf

                'Return
                Return R
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Settings for ggforce::stat_delvor_summary drawn with a point geom, adding bound, eps and
    ''' normalize to the common arguments.
    ''' </summary>
    <Serializable()> Public Class stat_delvor_summary
        Public parent As Plot
        Public m_geom As stat_geom

        Public ReadOnly Property Text As String
            Get
                Return "stat_delvor_summary"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Summary statistics for Voronoi tesselation"
            End Get
        End Property

        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property
        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property

        Public ReadOnly Property DataFinal As String
            Get
                Dim m_Final As String
                If DataFilter = "" Then
                    m_Final = m_Data
                Else
                    m_Final = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                End If
                Return m_Final
            End Get
        End Property

        Private m_x As String = ""
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property
        Private m_y As String = ""
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Written unquoted as bound= only when non-empty, so it must already be an R expression.
        ''' </summary>
        Private m_bound As String = ""
        Public Property bound As String
            Get
                Return m_bound
            End Get
            Set(value As String)
                m_bound = value
            End Set
        End Property

        ''' <summary>
        ''' Held as the text "1e-09" and emitted unquoted as eps=1e-09; empty omits it.
        ''' </summary>
        Private m_eps As String = "1e-09"
        Public Property eps As String
            Get
                Return m_eps
            End Get
            Set(value As String)
                m_eps = value
            End Set
        End Property

        ''' <summary>
        ''' Always written, as normalize=TRUE or normalize=FALSE.
        ''' </summary>
        Private m_normalize As Boolean = False
        Public Property normalize As Boolean
            Get
                Return m_normalize
            End Get
            Set(value As Boolean)
                m_normalize = value
            End Set
        End Property

        Public ComputedVariables As List(Of String) = New List(Of String)

        ''' <summary>
        ''' Registers thirteen computed values, covering point and centroid coordinates plus
        ''' triangle and Voronoi measures, each in ..name.. form.
        ''' </summary>
        Sub New()
            m_geom = New stat_geom("point")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..xcent..")
            ComputedVariables.Add("..ycent..")
            ComputedVariables.Add("..xorig..")
            ComputedVariables.Add("..yorig..")
            ComputedVariables.Add("..ntri..")
            ComputedVariables.Add("..triarea..")
            ComputedVariables.Add("..triprop..")
            ComputedVariables.Add("..nsides..")
            ComputedVariables.Add("..nedges..")
            ComputedVariables.Add("..vorarea..")
            ComputedVariables.Add("..vorprop..")
        End Sub

        ''' <summary>
        ''' Order after position: bound, eps, normalize, na.rm, show.legend, inherit.aes. With
        ''' defaults the tail reads "eps=1e-09, normalize=FALSE, na.rm=FALSE, inherit.aes=TRUE".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim R As String = ""
                R &= "ggforce::stat_delvor_summary("

                'Data
                If Data <> "" Then
                    ' Uses DataFinal so that a filter is applied, and only when Data is set.
                    R &= "data=" & DataFinal & ", "
                End If

                'AES
                If (x <> "" Or y <> "" Or m_geom.GetAESProperties <> "") Then
                    Dim AES As String = "aes("
                    If x <> "" Then AES &= "x=" & x & ", "
                    If y <> "" Then AES &= "y=" & y & ", "
                    If m_geom.GetAESProperties <> "" Then AES &= m_geom.GetAESProperties()
                    ' Drops the ", " left by whichever mapping came last before aes() is closed.
                    If AES.EndsWith(", ") Then AES = AES.Substring(0, AES.Length - 2)
                    AES &= "), "
                    R &= AES
                End If

                'Other properties
                If m_geom.GetNonAESProperties <> "" Then R &= m_geom.GetNonAESProperties()

                'Geom
                R &= "geom=" & Chr(34) & m_geom.Name & Chr(34) & ", "

                'Position
                R &= position.RCode

                'bound
                If bound <> "" Then R &= "bound=" & bound & ", "

                'eps
                If eps <> "" Then R &= "eps=" & eps & ", "

                'normalize
                If normalize = True Then R &= "normalize=TRUE, " Else R &= "normalize=FALSE, "

                'na.rm
                If na_rm = True Then R &= "na.rm=TRUE, " Else R &= "na.rm=FALSE, "

                'show.legend
                If show_legend <> "" Then R &= "show.legend=" & show_legend & ", "

                'inherit.aes
                If inherit_aes = True Then R &= "inherit.aes=TRUE, " Else R &= "inherit.aes=FALSE, "

                'Remove "," and add parenthesis
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                ' Same closing as the other terms: the trailing separator is removed, then ") + "
                ' and a CRLF are appended.
                R &= ") + " & vbCrLf

                'Return
                Return R
            End Get
        End Property

    End Class

    <Serializable()> Partial Public Class facet_grid

#Region "Menu structure"
        ''' <summary>
        ''' The owning plot; set from outside, since no member of this class assigns it.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' Menu label matching the R function name facet_grid.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "facet_grid"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/facet_grid.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Lay out panels In a grid."
            End Get
        End Property
#End Region

        ''' <summary>
        ''' R expression for the row facetting variables, kept verbatim; empty by default.
        ''' </summary>
        Private m_Rows As String = ""
        Public Property Rows As String
            Get
                Return m_Rows
            End Get
            Set(value As String)
                m_Rows = value
            End Set
        End Property

        ''' <summary>
        ''' R expression for the column facetting variables, kept verbatim; empty by default.
        ''' </summary>
        Private m_Cols As String = ""
        Public Property Cols As String
            Get
                Return m_Cols
            End Get
            Set(value As String)
                m_Cols = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text rather than a Boolean, so it can hold either FALSE/TRUE or another R
        ''' expression for margins.
        ''' </summary>
        Private m_margins As String = "FALSE"
        Public Property margins As String
            Get
                Return m_margins
            End Get
            Set(value As String)
                m_margins = value
            End Set
        End Property

        ''' <summary>
        ''' Stored without surrounding quote marks, unlike type and method in the stat classes, so
        ''' the value alone does not show how it will be quoted in R.
        ''' </summary>
        Private m_scales As String = "fixed"
        Public Property scales As String
            Get
                Return m_scales
            End Get
            Set(value As String)
                m_scales = value
            End Set
        End Property

        ''' <summary>
        ''' Like scales, this defaults to the unquoted text "fixed".
        ''' </summary>
        Private m_space As String = "fixed"
        Public Property space As String
            Get
                Return m_space
            End Get
            Set(value As String)
                m_space = value
            End Set
        End Property

        ''' <summary>
        ''' Boolean with a default of TRUE.
        ''' </summary>
        Private m_shrink As Boolean = True
        Public Property shrink As Boolean
            Get
                Return m_shrink
            End Get
            Set(value As Boolean)
                m_shrink = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the name of a labeller function as plain text, label_value by default.
        ''' </summary>
        Private m_labeller As String = "label_value"
        Public Property labeller As String
            Get
                Return m_labeller
            End Get
            Set(value As String)
                m_labeller = value
            End Set
        End Property

        ''' <summary>
        ''' Boolean with a default of TRUE.
        ''' </summary>
        Private m_as_table As Boolean = True
        Public Property as_table As Boolean
            Get
                Return m_as_table
            End Get
            Set(value As Boolean)
                m_as_table = value
            End Set
        End Property

        ''' <summary>
        ''' Empty by default; any value is kept as given.
        ''' </summary>
        Private m_switch As String = ""
        Public Property switch As String
            Get
                Return m_switch
            End Get
            Set(value As String)
                m_switch = value
            End Set
        End Property

        ''' <summary>
        ''' Boolean with a default of TRUE.
        ''' </summary>
        Private m_drop As Boolean = True
        Public Property drop As Boolean
            Get
                Return m_drop
            End Get
            Set(value As Boolean)
                m_drop = value
            End Set
        End Property

    End Class

End Class
