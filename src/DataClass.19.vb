' Builds the ggplot2 R call text for several statistical-transformation layers: one-dimensional
' binning, rectangular and hexagonal 2-D binning, boxplot summaries, contours and counts. Each
' nested class keeps its arguments as strings or Booleans, owns a stat_geom that supplies the geom
' name plus its aesthetic and non-aesthetic argument text, and holds a ggPosition whose own RCode
' is spliced in. RCode reads these in a fixed order (data, aes(), geom arguments, geom name,
' position, stat-specific arguments, then na.rm, show.legend and inherit.aes) and appends each as
' name=value followed by a comma-space separator, trimming the last separator at the end. The
' result ends in " + " and a line break so it can be joined with further layers. Properties can be
' set in any order; only the values current when RCode is read are used.
Imports System.Windows.Forms
Imports System.Windows.Controls

Partial Public Class DataClass

#Region "Statistical transformations"

    Partial Public Class stat_bin



        ''' <summary>
        ''' Binning arguments are kept as raw strings and pasted into the R call unquoted, so a
        ''' value such as 0.5 or an R expression must already be valid R; an empty string leaves the
        ''' argument out of RCode entirely.
        ''' </summary>
        Property binwidth As String
            Get
                Return m_binwidth
            End Get
            Set(ByVal value As String)
                m_binwidth = value
            End Set
        End Property

        ''' <summary>
        ''' RCode writes bins and binwidth independently, so if both are filled both appear in the
        ''' call; nothing here chooses between them.
        ''' </summary>
        Property bins As String
            Get
                Return m_bins
            End Get
            Set(ByVal value As String)
                m_bins = value
            End Set
        End Property

        ''' <summary>
        ''' center and boundary are each emitted on their own when non-empty; setting both produces
        ''' both arguments.
        ''' </summary>
        Property center As String
            Get
                Return m_center
            End Get
            Set(ByVal value As String)
                m_center = value
            End Set
        End Property

        Property boundary As String
            Get
                Return m_boundary
            End Get
            Set(ByVal value As String)
                m_boundary = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the other binning strings, closed is wrapped in double quotes by RCode, so it
        ''' should hold a bare word: right becomes closed="right".
        ''' </summary>
        Property closed As String
            Get
                Return m_closed
            End Get
            Set(ByVal value As String)
                m_closed = value
            End Set
        End Property

        ''' <summary>
        ''' A Boolean, so RCode always writes it as pad=TRUE or pad=FALSE and never leaves it to the
        ''' R default.
        ''' </summary>
        Property pad As Boolean
            Get
                Return m_pad
            End Get
            Set(ByVal value As Boolean)
                m_pad = value
            End Set
        End Property

        ''' <summary>
        ''' Written unquoted like binwidth, so c(0, 10, 20) is emitted as breaks=c(0, 10, 20).
        ''' </summary>
        Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal value As String)
                m_breaks = value
            End Set
        End Property








        ''' <summary>
        ''' Builds the complete stat_bin(...) call. Only x is mapped directly; any further
        ''' aesthetics come from the geom's GetAESProperties text. Because inherit.aes is always
        ''' appended with a trailing separator, the final trim always fires and the output always
        ''' ends in ") + " plus CRLF. Example with Data df, no filter, x price, empty geom texts and
        ''' defaults: stat_bin(data=df, aes(x=price), geom="&lt;geom name&gt;", &lt;position
        ''' text&gt;pad=FALSE, na.rm=FALSE, inherit.aes=TRUE) + and a line break, plus whatever
        ''' binning strings are non-empty.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get


                '' Open code
                Dim output As String = ""
                output &= "stat_bin("

                '' Data
                If (Me.Data <> "") Then
                    ' DataFinal rather than Data is written, so a non-empty filter turns the
                    ' argument into a subset() call; the test only looks at Data, so a filter with
                    ' an empty Data still yields no data= argument.
                    output &= "data=" & Me.DataFinal & ", "
                End If

                '' Aesthetic
                If (Me.x <> "") Or (Me.m_geom.GetAESProperties <> "") Then
                    ' This block is reached only when x or the geom's aesthetic text is non-empty,
                    ' so an empty aes() is never written.
                    Dim aes As String = "aes("
                    If (Me.x <> "") Then
                        aes &= "x=" & Me.x & ", "
                    End If


                    ' The geom's aesthetic text is appended straight after the x entry with no
                    ' separator added, so it must already be in name=value form with its own
                    ' separators for the result to parse.
                    If (Me.m_geom.GetAESProperties <> "") Then
                        aes &= Me.m_geom.GetAESProperties
                    End If
                    ' Strips the separator left by the last entry: "aes(x=price, " becomes
                    ' "aes(x=price" before the closing brace and a fresh separator are added.
                    If (aes.EndsWith(", ")) Then
                        aes = aes.Substring(0, aes.Length - 2)
                    End If
                    ' Close Aesthetic brace
                    aes &= "), "
                    output &= aes
                End If

                '' Other geom's properties
                If (Me.m_geom.GetNonAESProperties <> "") Then
                    ' Non-aesthetic geom arguments are placed outside aes(), between the mapping
                    ' and the geom name, exactly as the geom returns them.
                    output &= Me.m_geom.GetNonAESProperties
                End If

                '' Stat's GGProperties
                '' geom/stat
                output &= "geom=" & Chr(34) & Me.m_geom.Name & Chr(34) & ", "

                ' No separator is added around the position text, so whatever ggPosition.RCode
                ' returns is joined directly to the argument that follows.
                output &= Me.position.RCode

                '' binwidth
                If (Me.binwidth <> "") Then
                    ' Example: binwidth 0.25 produces binwidth=0.25 with no quoting or validation.
                    output &= "binwidth=" & Me.binwidth & ", "
                End If

                '' bins
                If (Me.bins <> "") Then
                    output &= "bins=" & Me.bins & ", "
                End If

                '' center
                If (Me.center <> "") Then
                    output &= "center=" & Me.center & ", "
                End If

                '' boundary
                If (Me.boundary <> "") Then
                    output &= "boundary=" & Me.boundary & ", "
                End If

                '' closed
                If (Me.closed <> "") Then
                    ' Chr(34) is the double-quote character, so the value is emitted as an R
                    ' string literal.
                    output &= "closed=" & Chr(34) & Me.closed & Chr(34) & ", "
                End If


                '' pad
                If (Me.pad = True) Then
                    ' Always present in the call, whichever way the flag is set.
                    output &= "pad=TRUE, "
                Else
                    output &= "pad=FALSE, "
                End If

                '' breaks
                If (Me.breaks <> "") Then
                    ' Empty breaks is skipped; any other text is inserted verbatim.
                    output &= "breaks=" & Me.breaks & ", "
                End If


                '' na.rm = FALSE,
                If (Me.na_rm = True) Then
                    ' na.rm is always written explicitly, defaulting to FALSE in the 2-D, hex,
                    ' boxplot, contour and count classes.
                    output &= "na.rm=TRUE, "
                Else
                    output &= "na.rm=FALSE, "
                End If

                '' show.legend = NA,
                If (Me.show_legend <> "") Then
                    ' Passed unquoted: an empty string omits it, while NA or TRUE is written as
                    ' the R constant.
                    output &= "show.legend=" & Me.show_legend & ", "
                End If


                If (Me.inherit_aes = True) Then
                    ' inherit.aes is the last argument and is always present, which guarantees the
                    ' trailing separator that the trim below removes.
                    output &= "inherit.aes=TRUE, "
                Else
                    output &= "inherit.aes=FALSE, "
                End If


                '' Remove trailing ", " and close code
                If (output.EndsWith(", ")) Then
                    ' Drops the final comma-space so the argument list closes cleanly before the
                    ' parenthesis.
                    output = output.Substring(0, output.Length - 2)
                End If
                ' The trailing " + " and CRLF let the caller concatenate this layer's text
                ' directly with the next ggplot2 component.
                output &= ") + " & vbCrLf

                Return output
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Settings for 2-D rectangular binning, with its geom built as tile. Marked Serializable, so
    ''' every field type it holds, including stat_geom, ggPosition and the Plot reference, must also
    ''' be serializable for an instance to be saved.
    ''' </summary>
    <Serializable()> Public Class stat_bin_2d
        ''' <summary>
        ''' Reference to the owning plot; RCode in this class does not read it.
        ''' </summary>
        Public parent As DataClass.Plot


        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Display name, identical to the R function name RCode opens with.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "stat_bin_2d"
            End Get
        End Property

        ''' <summary>
        ''' Pack-style resource path to the icon; every stat class in this file returns the same
        ''' path.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        ''' <summary>
        ''' Only stored: RCode ignores it and still produces text when it is False.
        ''' </summary>
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property


        Public ReadOnly Property ToolTip As String
            Get
                Return "Count number of observation in rectangular bins."
            End Get
        End Property

        ''' <summary>
        ''' Free-text R condition used by DataFinal; CR/LF pairs in it are flattened to spaces so a
        ''' multi-line filter still fits inside one argument.
        ''' </summary>
        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property

        ''' <summary>
        ''' Name or expression of the data frame for this layer; when empty no data= argument is
        ''' written.
        ''' </summary>
        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' Example: Data df and filter "a &gt; 1" + CRLF + "&amp; b &lt; 2" give subset(df, a &gt;
        ''' 1 &amp; b &lt; 2). Only vbCrLf pairs are replaced, so a lone LF stays in the text.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                Dim output As String
                If (DataFilter = "") Then
                    output = m_Data
                Else
                    output = "subset(" & m_Data & ", " & DataFilter.ToString().Replace(vbCrLf, " ") & ")"
                End If
                Return output
            End Get
        End Property


        ''' <summary>
        ''' Column expression written as x= inside aes(); empty leaves x unmapped by this layer.
        ''' </summary>
        Private m_x As String = ""
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property

        ''' <summary>
        ''' Written as y= inside aes(), right after x.
        ''' </summary>
        Private m_y As String = ""
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(ByVal value As String)
                m_y = value
            End Set
        End Property

        ''' <summary>
        ''' Each instance gets its own ggPosition, starting as identity.
        ''' </summary>
        Private m_position As DataClass.ggPosition = New DataClass.ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' False by default, so RCode writes na.rm=FALSE unless changed.
        ''' </summary>
        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        ''' <summary>
        ''' Empty by default, so show.legend is omitted unless set.
        ''' </summary>
        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        ''' <summary>
        ''' True by default, giving inherit.aes=TRUE in the output.
        ''' </summary>
        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property


        ''' <summary>
        ''' Public and assigned only in the constructor; RCode dereferences it several times without
        ''' a null check, so setting it to Nothing makes RCode throw.
        ''' </summary>
        Public m_geom As stat_geom
        ''' <summary>
        ''' Names in ggplot2's ..name.. notation for values this stat computes; filled once in the
        ''' constructor.
        ''' </summary>
        Public ComputedVariables As List(Of String) = New List(Of String)


        ''' <summary>
        ''' Creates the tile geom and sets its x and y flags True and the z flag False before
        ''' anything reads it.
        ''' </summary>
        Public Sub New()
            Me.m_geom = New stat_geom("tile")

            Me.m_geom.is_X_Applied = True
            Me.m_geom.is_Y_Applied = True
            Me.m_geom.is_Z_applied = False


            ComputedVariables.Add("..count..")

        End Sub

        Private m_binwidth As String = ""
        Public Property binwidth As String
            Get
                Return m_binwidth
            End Get
            Set(ByVal value As String)
                m_binwidth = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 30, so bins=30 is written unless the value is cleared to an empty string.
        ''' </summary>
        Private m_bins As String = "30"
        Public Property bins As String
            Get
                Return m_bins
            End Get
            Set(ByVal value As String)
                m_bins = value
            End Set
        End Property

        ''' <summary>
        ''' True by default; RCode always emits it as drop=TRUE or drop=FALSE.
        ''' </summary>
        Private m_drop As Boolean = True
        Public Property drop As Boolean
            Get
                Return m_drop
            End Get
            Set(ByVal value As Boolean)
                m_drop = value
            End Set
        End Property

        ''' <summary>
        ''' Same layout as the other stats here, with x then y inside aes() and bins, binwidth and
        ''' drop after the position text. Example with Data df, x a, y b, empty geom texts and
        ''' defaults: stat_bin_2d(data=df, aes(x=a, y=b), geom="&lt;geom name&gt;", &lt;position
        ''' text&gt;bins=30, drop=TRUE, na.rm=FALSE, inherit.aes=TRUE) + and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get


                '' Open code
                Dim output As String = ""
                output &= "stat_bin_2d("

                '' Data
                If (Me.Data <> "") Then
                    output &= "data=" & Me.DataFinal & ", "
                End If

                '' Aesthetic
                If (Me.x <> "" Or Me.y <> "") Or (Me.m_geom.GetAESProperties <> "") Then
                    ' Opened when x, y or the geom's aesthetic text is non-empty; with all of them
                    ' empty no aes() argument appears.
                    Dim aes As String = "aes("
                    If (Me.x <> "") Then
                        aes &= "x=" & Me.x & ", "
                    End If
                    If (Me.y <> "") Then
                        aes &= "y=" & Me.y & ", "
                    End If

                    If (Me.m_geom.GetAESProperties <> "") Then
                        aes &= Me.m_geom.GetAESProperties
                    End If
                    ' Removes the separator after the last mapped entry, whether that came from y
                    ' or from the geom's text.
                    If (aes.EndsWith(", ")) Then
                        aes = aes.Substring(0, aes.Length - 2)
                    End If
                    ' Close Aesthetic brace
                    aes &= "), "
                    output &= aes
                End If

                '' Other geom's properties
                If (Me.m_geom.GetNonAESProperties <> "") Then
                    output &= Me.m_geom.GetNonAESProperties
                End If

                '' Stat's GGProperties
                '' geom/stat
                output &= "geom=" & Chr(34) & Me.m_geom.Name & Chr(34) & ", "

                ' Position text comes right after the geom name and is joined to binwidth or bins
                ' with no separator of its own.
                output &= Me.position.RCode


                '' binwidth
                If (Me.binwidth <> "") Then
                    output &= "binwidth=" & Me.binwidth & ", "
                End If

                '' bins
                If (Me.bins <> "") Then
                    ' With the default of 30 this branch runs unless the user clears bins.
                    output &= "bins=" & Me.bins & ", "
                End If

                '' drop
                If (Me.drop = True) Then
                    ' drop is specific to this class; the hex variant has no such argument.
                    output &= "drop=TRUE, "
                Else
                    output &= "drop=FALSE, "
                End If

                '' na.rm = FALSE,
                If (Me.na_rm = True) Then
                    output &= "na.rm=TRUE, "
                Else
                    output &= "na.rm=FALSE, "
                End If

                '' show.legend = NA,
                If (Me.show_legend <> "") Then
                    output &= "show.legend=" & Me.show_legend & ", "
                End If


                If (Me.inherit_aes = True) Then
                    output &= "inherit.aes=TRUE, "
                Else
                    output &= "inherit.aes=FALSE, "
                End If


                '' Remove trailing ", " and close code
                If (output.EndsWith(", ")) Then
                    ' Always applies here, since inherit.aes has just added a separator.
                    output = output.Substring(0, output.Length - 2)
                End If
                output &= ") + " & vbCrLf

                Return output
            End Get
        End Property


    End Class


    ''' <summary>
    ''' Hexagonal binning layer; its arguments match stat_bin_2d except that there is no drop, and
    ''' its geom is built as hex.
    ''' </summary>
    <Serializable()> Public Class stat_bin_hex
        Public parent As DataClass.Plot


        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property Text As String
            Get
                Return "stat_bin_hex"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property


        Public ReadOnly Property ToolTip As String
            Get
                Return "Bin 2d plane into hexagons."
            End Get
        End Property

        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property

        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property

        Public ReadOnly Property DataFinal As String
            Get
                Dim output As String
                If (DataFilter = "") Then
                    output = m_Data
                Else
                    ' Same flattening as the other classes: each CRLF inside the filter becomes a
                    ' single space.
                    output = "subset(" & m_Data & ", " & DataFilter.ToString().Replace(vbCrLf, " ") & ")"
                End If
                Return output
            End Get
        End Property


        Private m_x As String = ""
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = ""
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(ByVal value As String)
                m_y = value
            End Set
        End Property

        ''' <summary>
        ''' Identity position by default, the same start as the rectangular binning class.
        ''' </summary>
        Private m_position As DataClass.ggPosition = New DataClass.ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property


        Public m_geom As stat_geom
        Public ComputedVariables As List(Of String) = New List(Of String)


        ''' <summary>
        ''' Builds the hex geom with x and y flags set and z cleared, then registers ..count.. as
        ''' the only computed variable.
        ''' </summary>
        Public Sub New()
            Me.m_geom = New stat_geom("hex")

            Me.m_geom.is_X_Applied = True
            Me.m_geom.is_Y_Applied = True
            Me.m_geom.is_Z_applied = False


            ComputedVariables.Add("..count..")

        End Sub

        Private m_binwidth As String = ""
        Public Property binwidth As String
            Get
                Return m_binwidth
            End Get
            Set(ByVal value As String)
                m_binwidth = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 30 as in the rectangular variant, so bins=30 appears in the call by default.
        ''' </summary>
        Private m_bins As String = "30"
        Public Property bins As String
            Get
                Return m_bins
            End Get
            Set(ByVal value As String)
                m_bins = value
            End Set
        End Property

        ''' <summary>
        ''' Emits stat_bin_hex(...) with x and y in aes(), then the geom's arguments, geom name,
        ''' position text, binwidth and bins, and the three common flags. With defaults and a filled
        ''' binwidth of 1 the tail reads binwidth=1, bins=30, na.rm=FALSE, inherit.aes=TRUE) + and a
        ''' line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get


                '' Open code
                Dim output As String = ""
                output &= "stat_bin_hex("

                '' Data
                If (Me.Data <> "") Then
                    output &= "data=" & Me.DataFinal & ", "
                End If

                '' Aesthetic
                If (Me.x <> "" Or Me.y <> "") Or (Me.m_geom.GetAESProperties <> "") Then
                    Dim aes As String = "aes("
                    If (Me.x <> "") Then
                        aes &= "x=" & Me.x & ", "
                    End If
                    If (Me.y <> "") Then
                        aes &= "y=" & Me.y & ", "
                    End If

                    If (Me.m_geom.GetAESProperties <> "") Then
                        aes &= Me.m_geom.GetAESProperties
                    End If
                    If (aes.EndsWith(", ")) Then
                        aes = aes.Substring(0, aes.Length - 2)
                    End If
                    ' Close Aesthetic brace
                    aes &= "), "
                    output &= aes
                End If

                '' Other geom's properties
                If (Me.m_geom.GetNonAESProperties <> "") Then
                    output &= Me.m_geom.GetNonAESProperties
                End If

                '' Stat's GGProperties
                '' geom/stat
                output &= "geom=" & Chr(34) & Me.m_geom.Name & Chr(34) & ", "

                output &= Me.position.RCode


                '' binwidth
                If (Me.binwidth <> "") Then
                    output &= "binwidth=" & Me.binwidth & ", "
                End If

                '' bins
                If (Me.bins <> "") Then
                    ' bins is written after binwidth, the reverse of the order used in the contour
                    ' class.
                    output &= "bins=" & Me.bins & ", "
                End If


                '' na.rm = FALSE,
                If (Me.na_rm = True) Then
                    output &= "na.rm=TRUE, "
                Else
                    output &= "na.rm=FALSE, "
                End If

                '' show.legend = NA,
                If (Me.show_legend <> "") Then
                    output &= "show.legend=" & Me.show_legend & ", "
                End If


                If (Me.inherit_aes = True) Then
                    output &= "inherit.aes=TRUE, "
                Else
                    output &= "inherit.aes=FALSE, "
                End If


                '' Remove trailing ", " and close code
                If (output.EndsWith(", ")) Then
                    output = output.Substring(0, output.Length - 2)
                End If
                output &= ") + " & vbCrLf

                Return output
            End Get
        End Property


    End Class


    ''' <summary>
    ''' Boxplot statistic whose default position is dodge rather than identity and whose only
    ''' stat-specific argument is coef.
    ''' </summary>
    <Serializable()> Public Class stat_boxplot
        Public parent As DataClass.Plot


        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property Text As String
            Get
                Return "stat_boxplot"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property


        Public ReadOnly Property ToolTip As String
            Get
                Return "Calculate components of box and whisker plot."
            End Get
        End Property

        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property

        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property

        Public ReadOnly Property DataFinal As String
            Get
                Dim output As String
                If (DataFilter = "") Then
                    output = m_Data
                Else
                    output = "subset(" & m_Data & ", " & DataFilter.ToString().Replace(vbCrLf, " ") & ")"
                End If
                Return output
            End Get
        End Property


        Private m_x As String = ""
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = ""
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(ByVal value As String)
                m_y = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as dodge, so the position text differs from the binning layers unless replaced.
        ''' </summary>
        Private m_position As DataClass.ggPosition = New DataClass.ggPosition("dodge")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property


        Public m_geom As stat_geom
        Public ComputedVariables As List(Of String) = New List(Of String)


        ''' <summary>
        ''' Builds the boxplot geom with x and y flags set, then lists eight computed variables in
        ''' the order ymin, lower, middle, upper, ymax with width and the two notch bounds placed
        ''' among them.
        ''' </summary>
        Public Sub New()
            Me.m_geom = New stat_geom("boxplot")

            Me.m_geom.is_X_Applied = True
            Me.m_geom.is_Y_Applied = True
            Me.m_geom.is_Z_applied = False


            ComputedVariables.Add("..width..")
            ComputedVariables.Add("..ymin..")
            ComputedVariables.Add("..lower..")
            ComputedVariables.Add("..notchlower..")
            ComputedVariables.Add("..middle..")
            ComputedVariables.Add("..notchupper..")
            ComputedVariables.Add("..upper..")
            ComputedVariables.Add("..ymax..")
        End Sub

        ''' <summary>
        ''' Stored as text and written unquoted, so the default yields coef=1.5; clearing it to an
        ''' empty string omits the argument.
        ''' </summary>
        Private m_coef As String = "1.5"
        Public Property coef As String
            Get
                Return m_coef
            End Get
            Set(ByVal value As String)
                m_coef = value
            End Set
        End Property

        ''' <summary>
        ''' Emits stat_boxplot(...) in the shared order with coef placed right after the position
        ''' text. Example with Data df, x g, y v and defaults: stat_boxplot(data=df, aes(x=g, y=v),
        ''' geom="&lt;geom name&gt;", &lt;position text&gt;coef=1.5, na.rm=FALSE, inherit.aes=TRUE)
        ''' + and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get


                '' Open code
                Dim output As String = ""
                output &= "stat_boxplot("

                '' Data
                If (Me.Data <> "") Then
                    output &= "data=" & Me.DataFinal & ", "
                End If

                '' Aesthetic
                If (Me.x <> "" Or Me.y <> "") Or (Me.m_geom.GetAESProperties <> "") Then
                    ' Entered when either axis or the geom's aesthetic text is set; a boxplot with
                    ' only y mapped still gets aes(y=...).
                    Dim aes As String = "aes("
                    If (Me.x <> "") Then
                        aes &= "x=" & Me.x & ", "
                    End If
                    If (Me.y <> "") Then
                        aes &= "y=" & Me.y & ", "
                    End If

                    If (Me.m_geom.GetAESProperties <> "") Then
                        aes &= Me.m_geom.GetAESProperties
                    End If
                    If (aes.EndsWith(", ")) Then
                        aes = aes.Substring(0, aes.Length - 2)
                    End If
                    ' Close Aesthetic brace
                    aes &= "), "
                    output &= aes
                End If

                '' Other geom's properties
                If (Me.m_geom.GetNonAESProperties <> "") Then
                    output &= Me.m_geom.GetNonAESProperties
                End If

                '' Stat's GGProperties
                '' geom/stat
                output &= "geom=" & Chr(34) & Me.m_geom.Name & Chr(34) & ", "

                output &= Me.position.RCode


                '' coef
                If (Me.coef <> "") Then
                    ' Any R numeric expression is accepted as-is, e.g. 3 gives coef=3.
                    output &= "coef=" & Me.coef & ", "
                End If

                '' na.rm = FALSE,
                If (Me.na_rm = True) Then
                    output &= "na.rm=TRUE, "
                Else
                    output &= "na.rm=FALSE, "
                End If

                '' show.legend = NA,
                If (Me.show_legend <> "") Then
                    output &= "show.legend=" & Me.show_legend & ", "
                End If


                If (Me.inherit_aes = True) Then
                    output &= "inherit.aes=TRUE, "
                Else
                    output &= "inherit.aes=FALSE, "
                End If


                '' Remove trailing ", " and close code
                If (output.EndsWith(", ")) Then
                    output = output.Substring(0, output.Length - 2)
                End If
                output &= ") + " & vbCrLf

                Return output
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Contour layer that adds a z aesthetic alongside x and y and builds its geom with the z flag
    ''' set.
    ''' </summary>
    <Serializable()> Public Class stat_contour
        Public parent As DataClass.Plot


        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property Text As String
            Get
                Return "stat_contour"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property


        Public ReadOnly Property ToolTip As String
            Get
                Return "Calculate contours of 3d data."
            End Get
        End Property

        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property

        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property

        Public ReadOnly Property DataFinal As String
            Get
                Dim output As String
                If (DataFilter = "") Then
                    output = m_Data
                Else
                    output = "subset(" & m_Data & ", " & DataFilter.ToString().Replace(vbCrLf, " ") & ")"
                End If
                Return output
            End Get
        End Property


        Private m_x As String = ""
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = ""
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(ByVal value As String)
                m_y = value
            End Set
        End Property

        ''' <summary>
        ''' Written as z= inside aes() after x and y; empty leaves it unmapped.
        ''' </summary>
        Private m_z As String = ""
        Public Property z As String
            Get
                Return m_z
            End Get
            Set(ByVal value As String)
                m_z = value
            End Set
        End Property

        Private m_position As DataClass.ggPosition = New DataClass.ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property


        Public m_geom As stat_geom
        Public ComputedVariables As List(Of String) = New List(Of String)


        ''' <summary>
        ''' Builds the contour geom with x, y and z flags all set True and registers ..level.. as
        ''' its computed variable.
        ''' </summary>
        Public Sub New()
            Me.m_geom = New stat_geom("contour")

            Me.m_geom.is_X_Applied = True
            Me.m_geom.is_Y_Applied = True
            Me.m_geom.is_Z_applied = True


            ComputedVariables.Add("..level..")

        End Sub

        ''' <summary>
        ''' Empty by default here, unlike the 2-D binning classes, so no bins argument is written
        ''' unless the user supplies one.
        ''' </summary>
        Private m_bins As String = ""
        Public Property bins As String
            Get
                Return m_bins
            End Get
            Set(ByVal value As String)
                m_bins = value
            End Set
        End Property

        Private m_binwidth As String = ""
        Public Property binwidth As String
            Get
                Return m_binwidth
            End Get
            Set(ByVal value As String)
                m_binwidth = value
            End Set
        End Property

        ''' <summary>
        ''' Emits stat_contour(...) with x, y and z mapped in that order, then the geom's arguments,
        ''' geom name, position text, bins, binwidth and the common flags. Example with x a, y b, z
        ''' h and no data or binning: stat_contour(aes(x=a, y=b, z=h), geom="&lt;geom name&gt;",
        ''' &lt;position text&gt;na.rm=FALSE, inherit.aes=TRUE) + and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get


                '' Open code
                Dim output As String = ""
                output &= "stat_contour("

                '' Data
                If (Me.Data <> "") Then
                    output &= "data=" & Me.DataFinal & ", "
                End If

                '' Aesthetic
                If (Me.x <> "" Or Me.y <> "" Or Me.z <> "") Or (Me.m_geom.GetAESProperties <> "") Then
                    ' Reached when any of x, y, z or the geom's aesthetic text is non-empty.
                    Dim aes As String = "aes("
                    If (Me.x <> "") Then
                        aes &= "x=" & Me.x & ", "
                    End If
                    If (Me.y <> "") Then
                        aes &= "y=" & Me.y & ", "
                    End If
                    ' z comes last among the direct mappings, before any geom aesthetics.
                    If (Me.z <> "") Then
                        aes &= "z=" & Me.z & ", "
                    End If

                    If (Me.m_geom.GetAESProperties <> "") Then
                        aes &= Me.m_geom.GetAESProperties
                    End If
                    ' Trims the separator left by z or by the geom's text, so "aes(x=a, y=b, z=h,
                    ' " closes as "aes(x=a, y=b, z=h)".
                    If (aes.EndsWith(", ")) Then
                        aes = aes.Substring(0, aes.Length - 2)
                    End If
                    ' Close Aesthetic brace
                    aes &= "), "
                    output &= aes
                End If

                '' Other geom's properties
                If (Me.m_geom.GetNonAESProperties <> "") Then
                    output &= Me.m_geom.GetNonAESProperties
                End If

                '' Stat's GGProperties
                '' geom/stat
                output &= "geom=" & Chr(34) & Me.m_geom.Name & Chr(34) & ", "

                output &= Me.position.RCode


                '' bins
                If (Me.bins <> "") Then
                    ' bins precedes binwidth here; both are emitted if both are non-empty.
                    output &= "bins=" & Me.bins & ", "
                End If

                '' binwidth
                If (Me.binwidth <> "") Then
                    output &= "binwidth=" & Me.binwidth & ", "
                End If

                '' na.rm = FALSE,
                If (Me.na_rm = True) Then
                    output &= "na.rm=TRUE, "
                Else
                    output &= "na.rm=FALSE, "
                End If

                '' show.legend = NA,
                If (Me.show_legend <> "") Then
                    output &= "show.legend=" & Me.show_legend & ", "
                End If


                If (Me.inherit_aes = True) Then
                    output &= "inherit.aes=TRUE, "
                Else
                    output &= "inherit.aes=FALSE, "
                End If


                '' Remove trailing ", " and close code
                If (output.EndsWith(", ")) Then
                    output = output.Substring(0, output.Length - 2)
                End If
                output &= ") + " & vbCrLf

                Return output
            End Get
        End Property


    End Class


    ''' <summary>
    ''' Counting layer that maps only x; its bar geom has the y flag off, and its default position
    ''' is stack.
    ''' </summary>
    <Serializable()> Public Class stat_count
        Public parent As DataClass.Plot

        ''================ Interface =======================

        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property Text As String
            Get
                Return "stat_count"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Counts the number of cases at each x position (without binning into ranges)."
            End Get
        End Property

        '' non-AES Properties ==========================================
        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property

        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property

        Public ReadOnly Property DataFinal As String
            Get
                Dim output As String

                If (DataFilter = "") Then
                    output = m_Data
                Else
                    ' Same subset() wrapping as the other classes; with an empty Data the result
                    ' still starts "subset(, ", but RCode never writes it in that case because it
                    ' tests Data first.
                    output = "subset(" & m_Data & ", " & DataFilter.ToString().Replace(vbCrLf, " ") & ")"
                End If
                Return output
            End Get
        End Property

        '' AES Properties ==============================================

        Private m_x As String = ""
        ''' <summary>
        ''' The only direct aesthetic this class maps; y is left to the stat's computed values.
        ''' </summary>
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as stack, so the position text differs from the identity default of the binning
        ''' layers.
        ''' </summary>
        Private m_position As DataClass.ggPosition = New DataClass.ggPosition("stack")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property


        Public m_geom As stat_geom
        Public ComputedVariables As List(Of String) = New List(Of String)


        ''' <summary>
        ''' Builds the bar geom with only the x flag True and registers ..count.. and ..prop.. as
        ''' computed variables.
        ''' </summary>
        Public Sub New()
            Me.m_geom = New stat_geom("bar")

            Me.m_geom.is_X_Applied = True
            Me.m_geom.is_Y_Applied = False
            Me.m_geom.is_Z_applied = False


            ComputedVariables.Add("..count..")
            ComputedVariables.Add("..prop..")

        End Sub


        ''' <summary>
        ''' Has no stat-specific arguments: after the position text come only na.rm, show.legend and
        ''' inherit.aes. Example with Data df, x cut, empty geom texts and defaults:
        ''' stat_count(data=df, aes(x=cut), geom="&lt;geom name&gt;", &lt;position
        ''' text&gt;na.rm=FALSE, inherit.aes=TRUE) + and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get


                '' Open code
                Dim output As String = ""
                output &= "stat_count("

                '' Data
                If (Me.Data <> "") Then
                    output &= "data=" & Me.DataFinal & ", "
                End If

                '' Aesthetic
                If (Me.x <> "") Or (Me.m_geom.GetAESProperties <> "") Then
                    ' Opened when x or the geom's aesthetic text is non-empty; the geom's text
                    ' follows x with no separator added here.
                    Dim aes As String = "aes("
                    If (Me.x <> "") Then
                        aes &= "x=" & Me.x & ", "
                    End If


                    If (Me.m_geom.GetAESProperties <> "") Then
                        aes &= Me.m_geom.GetAESProperties
                    End If
                    If (aes.EndsWith(", ")) Then
                        aes = aes.Substring(0, aes.Length - 2)
                    End If
                    ' Close Aesthetic brace
                    aes &= "), "
                    output &= aes
                End If

                '' Other geom's properties
                If (Me.m_geom.GetNonAESProperties <> "") Then
                    output &= Me.m_geom.GetNonAESProperties
                End If

                '' Stat's GGProperties
                '' geom/stat
                output &= "geom=" & Chr(34) & Me.m_geom.Name & Chr(34) & ", "

                ' Position text is the last variable piece before the fixed flags, and is joined
                ' to na.rm with no separator of its own.
                output &= Me.position.RCode


                '' na.rm = FALSE,
                If (Me.na_rm = True) Then
                    output &= "na.rm=TRUE, "
                Else
                    output &= "na.rm=FALSE, "
                End If

                '' show.legend = NA,
                If (Me.show_legend <> "") Then
                    output &= "show.legend=" & Me.show_legend & ", "
                End If


                If (Me.inherit_aes = True) Then
                    output &= "inherit.aes=TRUE, "
                Else
                    output &= "inherit.aes=FALSE, "
                End If


                '' Remove trailing ", " and close code
                If (output.EndsWith(", ")) Then
                    ' Always trims here, since inherit.aes is always appended with a trailing
                    ' separator.
                    output = output.Substring(0, output.Length - 2)
                End If
                ' Same closing as every stat in this file, so these layers can be concatenated in
                ' any order.
                output &= ") + " & vbCrLf

                Return output
            End Get
        End Property


    End Class
#End Region

#Region "Scales"

#End Region


End Class
