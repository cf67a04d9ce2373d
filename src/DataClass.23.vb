' Holds the settings of several ggplot2 stat layers and turns them into R source text. Each nested
' class keeps its layer arguments as strings or booleans, creates a stat_geom with a fixed geom
' name in its constructor, and lists the computed variables its stat offers in ggplot2's ..name..
' notation. Callers set properties such as Data, DataFilter, x, y and the stat's own arguments,
' then read RCode. RCode pulls in DataFinal, the geom's aesthetic and non-aesthetic property text
' and position.RCode, and returns one call that ends in ") + " and a newline. stat_ydensity,
' stat_density_ridges, stat_binline and stat_chull build that text; stat_compare_means holds
' settings and a geom.
Partial Public Class DataClass

    Partial Public Class stat_ydensity

        ''' <summary>
        ''' Backing fields for the settings every layer here shares. The strings start empty, and
        ''' RCode leaves out any argument whose string is still empty.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_x As String = ""
        Private m_y As String = ""
        ''' <summary>
        ''' Violin layers default to dodging, so groups that share an x value sit side by side; the
        ''' other stat classes here default to "identity".
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("dodge")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' Names of the variables this stat computes, in ggplot2's ..name.. notation, so they can
        ''' be offered as values for aesthetics. The constructor fills the list, and each new
        ''' instance gets its own list.
        ''' </summary>
        Public ComputedVariables As New List(Of String)

        ''' <summary>
        ''' Sets up the geom this stat draws with. Because RCode writes m_geom.Name as the geom
        ''' argument, this layer's text always carries geom="violin" unless the geom object is
        ''' replaced.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("violin")

            ' Of the three axis flags on the geom, only x is switched on for the violin geom.
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = False
            m_geom.is_Z_applied = False
            ' These six names are the extra columns ggplot2's stat_ydensity returns alongside the
            ' input.
            ComputedVariables.Add("..density..")
            ComputedVariables.Add("..scaled..")
            ComputedVariables.Add("..count..")
            ComputedVariables.Add("..violinwidth..")
            ComputedVariables.Add("..n..")
            ComputedVariables.Add("..width..")
        End Sub

        ''' <summary>
        ''' Defaults for the density arguments. Since bw, adjust, kernel and scale are non-empty,
        ''' RCode writes all four until a caller sets them to "". trim starts False and is always
        ''' written, so the output carries trim=FALSE by default.
        ''' </summary>
        Private m_bw As String = "nrd0"
        Private m_adjust As String = "1"
        Private m_kernel As String = "gaussian"
        Private m_trim As Boolean = False
        Private m_scale As String = "area"


        ''' <summary>
        ''' The bandwidth rule name. RCode wraps it in double quotes, so it must be a rule name such
        ''' as "nrd0" and not a numeric expression.
        ''' </summary>
        Public Property bw As String
            Get
                Return m_bw
            End Get
            Set(value As String)
                m_bw = value
            End Set
        End Property
        ''' <summary>
        ''' Bandwidth multiplier, kept as text. RCode writes it unquoted, so "1.5" becomes
        ''' adjust=1.5 in the R call.
        ''' </summary>
        Public Property adjust As String
            Get
                Return m_adjust
            End Get
            Set(value As String)
                m_adjust = value
            End Set
        End Property

        ''' <summary>
        ''' Kernel name. RCode quotes it, so "epanechnikov" becomes kernel="epanechnikov".
        ''' </summary>
        Public Property kernel As String
            Get
                Return m_kernel
            End Get
            Set(value As String)
                m_kernel = value
            End Set
        End Property

        Public Property trim As Boolean
            Get
                Return m_trim
            End Get
            Set(value As Boolean)
                m_trim = value
            End Set
        End Property

        ''' <summary>
        ''' Violin width scaling rule. RCode quotes it, so the default becomes scale="area".
        ''' </summary>
        Public Property scale As String
            Get
                Return m_scale
            End Get
            Set(value As String)
                m_scale = value
            End Set
        End Property


        ''' <summary>
        ''' Builds the stat_ydensity(...) call by appending "name=value, " pieces in a fixed order
        ''' and then removing the last separator. With Data "df", x "grp", y "val", empty geom
        ''' property text and the other defaults, the result starts stat_ydensity(data=df,
        ''' aes(x=grp, y=val), geom="violin", . It goes on with the position text and bw="nrd0",
        ''' adjust=1, kernel="gaussian", trim=FALSE, scale="area", na.rm=FALSE, inherit.aes=TRUE,
        ''' and ends with ) + and a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim R As String
                R = ""

                'data
                R = R & "stat_ydensity("
                ' DataFinal is read only when Data is non-empty. A filter set without a data frame
                ' therefore never produces a subset() call with an empty first argument.
                If Data <> "" Then
                    R = R & "data=" & DataFinal & ", "
                End If

                'aes
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    ' The aes() block appears only when x, y or the geom's aesthetic text is
                    ' non-empty, so there is never an empty aes(). With only x "grp" set, the
                    ' block builds "aes(x=grp, ", is trimmed to "aes(x=grp" and closed as
                    ' "aes(x=grp), ".
                    Dim aes As String
                    aes = "aes("
                    If x <> "" Then
                        aes = aes & "x=" & x & ", "
                    End If

                    If y <> "" Then
                        aes = aes & "y=" & y & ", "
                    End If
                    If m_geom.GetAESProperties <> "" Then
                        aes = aes & m_geom.GetAESProperties()
                    End If
                    ' This trims the ", " left by the last piece, whether that piece came from x,
                    ' y or the geom's text, so the closing parenthesis follows a value directly.
                    If aes.EndsWith(", ") Then
                        aes = aes.Substring(0, aes.Length - 2)
                    End If
                    aes = aes & "), "
                    R = R & aes
                End If

                ' The geom's non-aesthetic settings are pasted in verbatim. They must carry their
                ' own separators, because nothing is added between them and the geom argument.
                If m_geom.GetNonAESProperties <> "" Then
                    R = R & m_geom.GetNonAESProperties()
                End If
                ' The geom name is written as a quoted R string taken from the geom object, not
                ' from a field of this class.
                R = R & "geom=""" & m_geom.Name & """, "
                ' The position text is appended without a separator, so whatever position.RCode
                ' returns must end in its own ", " if an argument follows.
                R = R & position.RCode


                If bw <> "" Then
                    R = R & "bw=""" & bw & """, "
                End If

                If adjust <> "" Then
                    R = R & "adjust=" & adjust & ", "
                End If

                If kernel <> "" Then
                    R = R & "kernel=""" & kernel & """, "
                End If

                ' Booleans are always written as R's TRUE or FALSE literals. Unlike empty strings
                ' they are never left out, so the call states them explicitly.
                If trim = True Then
                    R = R & "trim=TRUE, "
                Else
                    R = R & "trim=FALSE, "
                End If

                If scale <> "" Then
                    R = R & "scale=""" & scale & """, "
                End If

                If na_rm = True Then
                    R = R & "na.rm=TRUE, "
                Else
                    R = R & "na.rm=FALSE, "
                End If

                ' show_legend is passed through unquoted, so it must already be valid R, for
                ' example TRUE, FALSE or NA.
                If show_legend <> "" Then
                    R = R & "show.legend=" & show_legend & ", "
                End If
                ' inherit.aes is always the last argument written, so the final string always ends
                ' in ", " before the trim below.
                If inherit_aes = True Then
                    R = R & "inherit.aes=TRUE, "
                Else
                    R = R & "inherit.aes=FALSE, "
                End If
                ' This removes the separator left by the last argument, turning "...,
                ' inherit.aes=TRUE, " into "..., inherit.aes=TRUE" before the call is closed.
                If R.EndsWith(", ") Then
                    R = R.Substring(0, R.Length - 2)
                End If

                ' The trailing " + " and newline let this layer's text be joined directly after a
                ' ggplot() call or another layer. The consumer must append something after it to
                ' get complete R code.
                R = R & ") + " & vbNewLine

                Return R
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Settings for the ridgeline density stat from the ggridges package. The class keeps the same
    ''' data, aesthetic and flag members as the other stats, plus bandwidth, from, to, calc_ecdf and
    ''' quantiles. It is marked serializable, so each field it holds, including parent and m_geom,
    ''' must be of a serializable type for the runtime serializer.
    ''' </summary>
    <Serializable()> Public Class stat_density_ridges
        ''' <summary>
        ''' Back reference to the owning plot; it is assigned from outside the class.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' Fixed display name, which matches the R function the class generates.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "stat_density_ridges"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                ' A WPF pack path into the Norvetix assembly's resources. The other stat classes
                ' here use the same icon path.
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        ''' <summary>
        ''' Enabled flag, stored here and not read by RCode; the generated text does not depend on
        ''' it.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Fixed help text for this stat.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Stat for density ridgeline plots."
            End Get
        End Property

        ''' <summary>
        ''' An R logical expression used to filter the data frame. An empty value means no
        ''' filtering.
        ''' </summary>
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

        ''' <summary>
        ''' Wraps the data name in subset() when a filter is set. With Data "df" and DataFilter "age
        ''' &gt; 30" the result is subset(df, age &gt; 30). vbNewLine sequences inside a multi-line
        ''' filter become spaces, so the expression stays on one line in the generated call.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                Dim L As String = ""
                If DataFilter = "" Then
                    L = m_Data
                Else
                    ' DataFilter is a String already, so ToString returns the same text before the
                    ' line breaks are replaced.
                    L = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return L
            End Get
        End Property
        Private m_x As String = ""
        Private m_y As String = ""
        ''' <summary>
        ''' Ridgeline layers default to the identity position, which RCode writes through
        ''' position.RCode.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_bandwidth As String = ""
        Private m_from As String = ""
        Private m_to As String = ""
        Private m_calc_ecdf As Boolean = False
        ''' <summary>
        ''' Default quantile setting as R text. Because it is non-empty, RCode writes it even if the
        ''' caller never sets it.
        ''' </summary>
        Private m_quantiles As String = "5"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' The geom is a public field, so callers can read or change its properties directly, and
        ''' RCode always reads it at build time.
        ''' </summary>
        Public m_geom As stat_geom
        Public ComputedVariables As New List(Of String)


        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property bandwidth As String
            Get
                Return m_bandwidth
            End Get
            Set(value As String)
                m_bandwidth = value
            End Set
        End Property
        Public Property from As String
            Get
                Return m_from
            End Get
            Set(value As String)
                m_from = value
            End Set
        End Property

        ''' <summary>
        ''' The name carries a leading underscore because To is a reserved word in Visual Basic;
        ''' RCode still writes the argument as to=.
        ''' </summary>
        Public Property _to As String
            Get
                Return m_to
            End Get
            Set(value As String)
                m_to = value
            End Set
        End Property

        ''' <summary>
        ''' Whether the stat should also compute the empirical cumulative distribution. The value is
        ''' always written, as calc_ecdf=TRUE or calc_ecdf=FALSE.
        ''' </summary>
        Public Property calc_ecdf As Boolean
            Get
                Return m_calc_ecdf
            End Get
            Set(value As Boolean)
                m_calc_ecdf = value
            End Set
        End Property

        Public Property quantiles As String
            Get
                Return m_quantiles
            End Get
            Set(value As String)
                m_quantiles = value
            End Set
        End Property

        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Creates the density_ridges geom, switches on its x and y flags and lists the five
        ''' computed variables a ridgeline stat provides.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("density_ridges")

            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..density..")
            ComputedVariables.Add("..ecdf..")
            ComputedVariables.Add("..quantile..")

        End Sub

        ''' <summary>
        ''' Builds the call in the same order as stat_ydensity's RCode. The function name is
        ''' package-qualified with ggridges:: so the call works in R without attaching ggridges
        ''' first. The stat arguments follow the position text, and the trailing-separator trim and
        ''' the ") + " ending are the same.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim R As String
                R = ""

                'data
                R = R & "ggridges::stat_density_ridges("
                ' As in the other builders, the filtered data expression is used only when a data
                ' frame name is set.
                If Data <> "" Then
                    R = R & "data=" & DataFinal & ", "
                End If

                'aes
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim aes As String
                    aes = "aes("
                    If x <> "" Then
                        aes = aes & "x=" & x & ", "
                    End If

                    If y <> "" Then
                        aes = aes & "y=" & y & ", "
                    End If
                    If m_geom.GetAESProperties <> "" Then
                        aes = aes & m_geom.GetAESProperties()
                    End If
                    If aes.EndsWith(", ") Then
                        aes = aes.Substring(0, aes.Length - 2)
                    End If
                    aes = aes & "), "
                    R = R & aes
                End If

                If m_geom.GetNonAESProperties <> "" Then
                    R = R & m_geom.GetNonAESProperties()
                End If
                R = R & "geom=""" & m_geom.Name & """, "
                R = R & position.RCode

                ' bandwidth, from and to are written unquoted, so each must be an R numeric
                ' expression; "0.5" becomes bandwidth=0.5.
                If bandwidth <> "" Then
                    R = R & "bandwidth=" & bandwidth & ", "
                End If
                If from <> "" Then
                    R = R & "from=" & from & ", "
                End If

                If _to <> "" Then
                    R = R & "to=" & _to & ", "
                End If

                ' calc_ecdf is written whatever its value, so the output always states it.
                If calc_ecdf = True Then
                    R = R & "calc_ecdf=TRUE, "
                Else
                    R = R & "calc_ecdf=FALSE, "
                End If

                ' quantiles is written raw, for example quantiles =5 with the default, or
                ' quantiles =c(0.25, 0.75) for explicit cut points. R ignores the space before the
                ' equals sign.
                If quantiles <> "" Then
                    R = R & "quantiles =" & quantiles & ", "
                End If

                If na_rm = True Then
                    R = R & "na.rm=TRUE, "
                Else
                    R = R & "na.rm=FALSE, "
                End If

                If show_legend <> "" Then
                    R = R & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes = True Then
                    R = R & "inherit.aes=TRUE, "
                Else
                    R = R & "inherit.aes=FALSE, "
                End If
                ' inherit.aes comes last here too, so this trim always removes a trailing
                ' separator.
                If R.EndsWith(", ") Then
                    R = R.Substring(0, R.Length - 2)
                End If

                R = R & ") + " & vbNewLine

                Return R
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Settings for ggridges' binned ridgeline stat. It draws with the density_ridges geom and
    ''' carries stat_bin's binning arguments plus pad and draw_baseline. Like its siblings, it is
    ''' serializable and builds its layer text only when RCode is read.
    ''' </summary>
    <Serializable()> Public Class stat_binline
        Public parent As Plot
        Public ReadOnly Property Text As String
            Get
                Return "stat_binline"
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
                Return "Works like stat_bin except that the output is a ridgeline describing the histogram rather than a set of counts"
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

        ''' <summary>
        ''' Same filtering rule as the other stats: with a filter "sex == 'M'" on "df" the result is
        ''' subset(df, sex == 'M'), otherwise the bare data name.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                Dim L As String = ""
                If DataFilter = "" Then
                    L = m_Data
                Else
                    L = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return L
            End Get
        End Property
        Private m_x As String = ""
        Private m_y As String = ""
        ''' <summary>
        ''' Defaults to the identity position, like the other ridgeline stat.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        ''' <summary>
        ''' The binning settings are raw R text and are written only when non-empty, so ggridges'
        ''' own defaults apply to any left blank.
        ''' </summary>
        Private m_binwidth As String = ""
        Private m_bins As String = ""
        Private m_center As String = ""
        Private m_boundary As String = ""
        Private m_breaks As String = ""
        Private m_closed As String = ""
        ''' <summary>
        ''' pad and draw_baseline start True and are always written, so the default output carries
        ''' draw_baseline=TRUE, pad=TRUE.
        ''' </summary>
        Private m_pad As Boolean = True
        Private m_draw_baseline As Boolean = True
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        Public m_geom As stat_geom
        Public ComputedVariables As New List(Of String)

        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property binwidth As String
            Get
                Return m_binwidth
            End Get
            Set(value As String)
                m_binwidth = value
            End Set
        End Property
        Public Property bins As String
            Get
                Return m_bins
            End Get
            Set(value As String)
                m_bins = value
            End Set
        End Property

        Public Property center As String
            Get
                Return m_center
            End Get
            Set(value As String)
                m_center = value
            End Set
        End Property

        Public Property boundary As String
            Get
                Return m_boundary
            End Get
            Set(value As String)
                m_boundary = value
            End Set
        End Property

        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
            End Set
        End Property

        Public Property closed As String
            Get
                Return m_closed
            End Get
            Set(value As String)
                m_closed = value
            End Set
        End Property
        Public Property pad As Boolean
            Get
                Return m_pad
            End Get
            Set(value As Boolean)
                m_pad = value
            End Set
        End Property

        Public Property draw_baseline As Boolean
            Get
                Return m_draw_baseline
            End Get
            Set(value As Boolean)
                m_draw_baseline = value
            End Set
        End Property

        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same density_ridges geom as stat_density_ridges, with x and y flags on, and
        ''' lists stat_bin's count and density variables together with their normalised forms.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("density_ridges")

            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False

            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..count..")
            ComputedVariables.Add("..density..")
            ComputedVariables.Add("..ncount..")
            ComputedVariables.Add("..ndensity..")
        End Sub

        ''' <summary>
        ''' Builds a ggridges::stat_binline(...) call in the same way as the other builders. The
        ''' binning arguments come after the position text and the flags come last, in the order
        ''' draw_baseline, pad, na.rm, inherit.aes.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim R As String
                R = ""

                'data
                R = R & "ggridges::stat_binline("
                If Data <> "" Then
                    R = R & "data=" & DataFinal & ", "
                End If

                'aes
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim aes As String
                    aes = "aes("
                    If x <> "" Then
                        aes = aes & "x=" & x & ", "
                    End If

                    If y <> "" Then
                        aes = aes & "y=" & y & ", "
                    End If
                    If m_geom.GetAESProperties <> "" Then
                        aes = aes & m_geom.GetAESProperties()
                    End If
                    If aes.EndsWith(", ") Then
                        aes = aes.Substring(0, aes.Length - 2)
                    End If
                    aes = aes & "), "
                    R = R & aes
                End If

                If m_geom.GetNonAESProperties <> "" Then
                    R = R & m_geom.GetNonAESProperties()
                End If
                R = R & "geom=""" & m_geom.Name & """, "
                R = R & position.RCode


                ' binwidth, bins, center, boundary and breaks are copied in as written, so breaks
                ' can be any R vector expression such as seq(0, 100, 10).
                If binwidth <> "" Then
                    R = R & "binwidth=" & binwidth & ", "
                End If

                If bins <> "" Then
                    R = R & "bins=" & bins & ", "
                End If

                If center <> "" Then
                    R = R & "center=" & center & ", "
                End If

                If boundary <> "" Then
                    R = R & "boundary=" & boundary & ", "
                End If

                If breaks <> "" Then
                    R = R & "breaks=" & breaks & ", "
                End If
                ' closed is also written unquoted, so the caller must supply an R string literal
                ' with its quotes, for example "left" typed with quotes to give closed="left".
                If closed <> "" Then
                    R = R & "closed=" & closed & ", "
                End If

                ' Both flags are always emitted, even when they hold their default True.
                If draw_baseline = True Then
                    R = R & "draw_baseline=TRUE, "
                Else
                    R = R & "draw_baseline=FALSE, "
                End If

                If pad = True Then
                    R = R & "pad=TRUE, "
                Else
                    R = R & "pad=FALSE, "
                End If

                If na_rm = True Then
                    R = R & "na.rm=TRUE, "
                Else
                    R = R & "na.rm=FALSE, "
                End If

                If show_legend <> "" Then
                    R = R & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes = True Then
                    R = R & "inherit.aes=TRUE, "
                Else
                    R = R & "inherit.aes=FALSE, "
                End If
                ' The trailing ", " left by inherit.aes is trimmed before the call is closed.
                If R.EndsWith(", ") Then
                    R = R.Substring(0, R.Length - 2)
                End If

                R = R & ") + " & vbNewLine

                Return R
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Settings for ggpubr's convex hull stat, drawn with the path geom. Its RCode writes only the
    ''' data, aesthetics, geom, position and the shared na.rm, show.legend and inherit.aes flags.
    ''' </summary>
    <Serializable()> Public Class stat_chull
        Public parent As Plot
        Public ReadOnly Property Text As String
            Get
                Return "stat_chull"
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
                Return "Plot convex hull of a set of points"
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
                Dim L As String = ""
                If DataFilter = "" Then
                    L = m_Data
                Else
                    L = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return L
            End Get
        End Property
        ''' <summary>
        ''' These fields back the public properties of the same names. bandwidth, from and _to can
        ''' be set but do not reach the generated text.
        ''' </summary>
        Private m_x As String = ""
        Private m_y As String = ""
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_bandwidth As String = ""
        Private m_from As String = ""
        Private m_to As String = ""
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        Public m_geom As stat_geom
        Public ComputedVariables As New List(Of String)


        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property bandwidth As String
            Get
                Return m_bandwidth
            End Get
            Set(value As String)
                m_bandwidth = value
            End Set
        End Property
        Public Property from As String
            Get
                Return m_from
            End Get
            Set(value As String)
                m_from = value
            End Set
        End Property

        Public Property _to As String
            Get
                Return m_to
            End Get
            Set(value As String)
                m_to = value
            End Set
        End Property
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property


        ''' <summary>
        ''' Creates the path geom so the hull is drawn as a connected outline, with x and y flags
        ''' on.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("path")

            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False
            ' These three names are what ComputedVariables offers for this stat.
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..density..")

        End Sub

        ''' <summary>
        ''' Builds ggpubr::stat_chull(...) in the same order as the other builders. It has no
        ''' stat-specific arguments, so the flags follow the position text directly.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim R As String
                R = ""

                'data
                R = R & "ggpubr::stat_chull("
                ' When no data name is set, the data argument is left out and the layer uses the
                ' plot's data.
                If Data <> "" Then
                    R = R & "data=" & DataFinal & ", "
                End If

                'aes
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim aes As String
                    aes = "aes("
                    If x <> "" Then
                        aes = aes & "x=" & x & ", "
                    End If

                    If y <> "" Then
                        aes = aes & "y=" & y & ", "
                    End If
                    If m_geom.GetAESProperties <> "" Then
                        aes = aes & m_geom.GetAESProperties()
                    End If
                    If aes.EndsWith(", ") Then
                        aes = aes.Substring(0, aes.Length - 2)
                    End If
                    aes = aes & "), "
                    R = R & aes
                End If

                If m_geom.GetNonAESProperties <> "" Then
                    R = R & m_geom.GetNonAESProperties()
                End If
                R = R & "geom=""" & m_geom.Name & """, "
                ' position.RCode is followed directly by the flag arguments, so its text must end
                ' in a separator.
                R = R & position.RCode

                ' stat_chull takes no bandwidth, from or to, so those fields are not written.

                If na_rm = True Then
                    R = R & "na.rm=TRUE, "
                Else
                    R = R & "na.rm=FALSE, "
                End If

                If show_legend <> "" Then
                    R = R & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes = True Then
                    R = R & "inherit.aes=TRUE, "
                Else
                    R = R & "inherit.aes=FALSE, "
                End If
                ' The final separator is removed, giving for example ggpubr::stat_chull(aes(x=a,
                ' y=b), geom="path", ...inherit.aes=TRUE) followed by ) + and a newline.
                If R.EndsWith(", ") Then
                    R = R.Substring(0, R.Length - 2)
                End If

                R = R & ") + " & vbNewLine

                Return R
            End Get
        End Property
    End Class

    <Serializable()> Partial Public Class stat_compare_means
        ''' <summary>
        ''' Settings for ggpubr's mean comparison stat. The class uses the same data and filter
        ''' pattern as the other stats, plus test and label settings held as text or booleans.
        ''' </summary>
        Public parent As Plot
        Public ReadOnly Property Text As String
            Get
                Return "stat_compare_means"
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

        ''' <summary>
        ''' Fixed help text for this stat.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Add mean comparison p-values to a ggplot, such as box blots, dot plots and stripcharts."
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

        ''' <summary>
        ''' Returns the data name, or subset(data, filter) with line breaks in the filter flattened
        ''' to spaces when a filter is set.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                Dim L As String = ""
                If DataFilter = "" Then
                    L = m_Data
                Else
                    L = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return L
            End Get
        End Property
        Private m_x As String = ""
        Private m_y As String = ""
        Private m_position As ggPosition = New ggPosition("identity")
        ''' <summary>
        ''' The test method, reference group and comparison list are kept as free R text, empty by
        ''' default. paired and hide_ns are booleans that start False.
        ''' </summary>
        Private m_method As String = ""
        Private m_paired As Boolean = False
        Private m_ref_group As String = ""
        Private m_comparisons As String = ""
        Private m_hide_ns As Boolean = False
        ''' <summary>
        ''' The label settings are kept as text: separator, label type, label position in npc units
        ''' (0 to 1 across the panel) and position in data units.
        ''' </summary>
        Private m_label_sep As String = ""
        Private m_label As String = ""
        Private m_label_x_npc As String = ""
        Private m_label_y_npc As String = ""
        Private m_label_x As String = ""
        Private m_label_y As String = ""

        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        Public m_geom As stat_geom

        Public ComputedVariables As New List(Of String)


        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property method As String
            Get
                Return m_method
            End Get
            Set(value As String)
                m_method = value
            End Set
        End Property

        Public Property paired As Boolean
            Get
                Return m_paired
            End Get
            Set(value As Boolean)
                m_paired = value
            End Set
        End Property

        Public Property ref_group As String
            Get
                Return m_ref_group
            End Get
            Set(value As String)
                m_ref_group = value
            End Set
        End Property

        Public Property comparisons As String
            Get
                Return m_comparisons
            End Get
            Set(value As String)
                m_comparisons = value
            End Set
        End Property

        Public Property hide_ns As Boolean
            Get
                Return m_hide_ns
            End Get
            Set(value As Boolean)
                m_hide_ns = value
            End Set
        End Property

        Public Property label_sep As String
            Get
                Return m_label_sep
            End Get
            Set(value As String)
                m_label_sep = value
            End Set
        End Property

        Public Property label As String
            Get
                Return m_label
            End Get
            Set(value As String)
                m_label = value
            End Set
        End Property

        Public Property label_x_npc As String
            Get
                Return m_label_x_npc
            End Get
            Set(value As String)
                m_label_x_npc = value
            End Set
        End Property

        Public Property label_y_npc As String
            Get
                Return m_label_y_npc
            End Get
            Set(value As String)
                m_label_y_npc = value
            End Set
        End Property

        Public Property label_x As String
            Get
                Return m_label_x
            End Get
            Set(value As String)
                m_label_x = value
            End Set
        End Property

        Public Property label_y As String
            Get
                Return m_label_y
            End Get
            Set(value As String)
                m_label_y = value
            End Set
        End Property

        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Creates a text geom, since this stat writes its p-values as text labels, and switches on
        ''' its x and y flags.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("text")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False

            ' Only the x and y positions are listed as computed variables for this stat.
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
        End Sub

    End Class

End Class
