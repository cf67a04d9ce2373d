' Models ggplot2 coordinate systems, axis scales and plot labels as nested classes of DataClass,
' each turning its stored settings into one fragment of R source code. Every class pairs display
' members (Text, Image, ToolTip, IsEnabled) with properties that hold R argument text, and a
' read-only RCode property that builds the call from them. RCode adds an argument only when its
' value is non-empty or is a Boolean, trims the final ", ", and ends with " + " and a line break
' so the next fragment can be appended to the same R expression. The classes share no state with
' each other; each reads only its own fields.
Imports Microsoft.Win32

Partial Public Class DataClass

#Region "Coordinates"

    ''' <summary>
    ''' Emits coord_quickmap(...) from optional x/y limits and an expand flag. Because the class is
    ''' Serializable and parent is an ordinary field, serializing an instance also serializes the
    ''' Plot it points to.
    ''' </summary>
    <Serializable()> Public Class coord_quickmap
        Public parent As DataClass.Plot
        ''' <summary>
        ''' The R function name this element stands for, matching the call that RCode starts with.
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                Return "coord_quickmap"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                ' This is a WPF pack path into the Norvetix assembly's resources. All three coord
                ' elements share this image.
                Return "/Norvetix;component/Images/coord_map.png"
            End Get
        End Property

        ''' <summary>
        ''' Starts as True. Nothing in RCode reads it, so the generated text does not depend on this
        ''' flag.
        ''' </summary>
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Map projection"
            End Get
        End Property

        ''' <summary>
        ''' Holds an R vector literal for the x range, or an empty string meaning the argument is
        ''' left out of the call.
        ''' </summary>
        Public Property xlim() As String
            Get
                Return m_xlim
            End Get
            Set(value As String)
                ' A value already written as c(...) is kept as typed. For example "c(0, 10)" is
                ' stored unchanged.
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_xlim = value
                ElseIf value = "" Then
                    m_xlim = value
                Else
                    ' Bare numbers get wrapped, so "0, 10" is stored as "c(0, 10)" and RCode emits
                    ' xlim=c(0, 10).
                    m_xlim = "c(" + value + ")"
                End If
            End Set
        End Property
        Private m_xlim As String = ""

        Public Property ylim() As String
            Get
                Return m_ylim
            End Get
            Set(value As String)
                ' Same normalisation as xlim: "-5,5" becomes "c(-5,5)", a c(...) value or an empty
                ' string is kept unchanged.
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_ylim = value
                ElseIf value = "" Then
                    m_ylim = value
                Else
                    m_ylim = "c(" + value + ")"
                End If
            End Set
        End Property
        Private m_ylim As String = ""

        ''' <summary>
        ''' Written to R as the logical literal TRUE or FALSE. A Boolean has no empty state, so this
        ''' argument is always part of the call.
        ''' </summary>
        Public Property expand() As Boolean
            Get
                Return m_expand
            End Get
            Set(value As Boolean)
                m_expand = value
            End Set
        End Property
        Private m_expand As Boolean = True


        ''' <summary>
        ''' Builds the call by appending "name=value, " pieces in a fixed order, then removes the
        ''' final separator. With xlim "c(0,10)", ylim empty and expand True the result is
        ''' coord_quickmap(xlim=c(0,10), expand=TRUE) + followed by CR LF.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String = ""

                R += "coord_quickmap("
                ' Me.xlim reads the property, which already holds the c(...) form made by the
                ' setter, so no wrapping happens here.
                If Me.xlim <> "" Then R += "xlim=" + Me.xlim + ", "
                If Me.ylim <> "" Then R += "ylim=" + Me.ylim + ", "
                ' Because expand is always appended, the string always ends with ", " at this
                ' point and the trim below always runs for this class.
                If expand = True Then R += "expand=TRUE, " Else R += "expand=FALSE, "
                ' Cuts exactly the two characters ", " so the last argument is followed directly
                ' by the closing parenthesis. For example "coord_quickmap(expand=TRUE, " becomes
                ' "coord_quickmap(expand=TRUE".
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                ' The trailing " + " plus a line break lets the caller join this text with other
                ' layer fragments into one ggplot2 expression.
                R += ") + " + vbCrLf

                Return R
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Emits coord_map(...) with a projection name, an optional orientation vector and optional
    ''' axis limits. Unlike labs and the scale classes, an all-empty instance still yields
    ''' coord_map() + and a line break.
    ''' </summary>
    <Serializable()> Public Class coord_map
        Public parent As DataClass.Plot
        Public ReadOnly Property Text() As String
            Get
                Return "coord_map"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                ' Points at the same image resource as coord_quickmap and coord_proj.
                Return "/Norvetix;component/Images/coord_map.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Map projection"
            End Get
        End Property

'#Description:Projection name, which gets passed on to mapproject. 
'#Options:[Choice: "albers","azequalarea","azequidist","bonne","cylequalarea","cylindrical","eisenlohr","elliptic","equidistant","gilbert","gnomonic","lagrange","laue","lune","mercator","ortho","perspective","polyconic","rectangular","simpleconic","sinusoidal","stereographic","tetra","waterman","width"]
        Public Property projection() As String
            Get
                Return m_projection
            End Get
            Set(value As String)
                m_projection = value
            End Set
        End Property
        ''' <summary>
        ''' The default already carries its own double quotes (ChrW(34) is the quote character),
        ''' because RCode pastes projection in raw. A user value must therefore include quotes too,
        ''' e.g. "ortho" with quotes becomes projection="ortho".
        ''' </summary>
        Private m_projection As String = ChrW(34) + "mercator" + ChrW(34)

'#Description:a vector giving the length as 2 or 3. The first element is the rotation about the 'z' axis, the second the rotation about the y axis, then the optional third is the rotation about the x axis (a three-dimensional rotation can be expressed as a series of rotations about these three axes). For most projections, the first two elements will probably refer to latitude and longitude. See mapproject for the full details, and the default orientation used. 
        Public Property orientation() As String
            Get
                Return m_orientation
            End Get
            Set(value As String)
                m_orientation = value
            End Set
        End Property
        ''' <summary>
        ''' Passed to R exactly as typed, with no c(...) wrapping, so the caller must supply a
        ''' complete R expression such as c(90, 0, 0).
        ''' </summary>
        Private m_orientation As String = ""

'#Description:Limits for the x and y axes.
        Public Property xlim() As String
            Get
                Return m_xlim
            End Get
            Set(value As String)
                ' Applies the same c(...) wrapping as the other limit setters: "100,120" is stored
                ' as "c(100,120)".
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_xlim = value
                ElseIf value = "" Then
                    m_xlim = value
                Else
                    m_xlim = "c(" + value + ")"
                End If
            End Set
        End Property
        Private m_xlim As String = ""

        Public Property ylim() As String
            Get
                Return m_ylim
            End Get
            Set(value As String)
                ' Identical rule to xlim: empty or c(...) values are kept, anything else is
                ' wrapped in c( and ).
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_ylim = value
                ElseIf value = "" Then
                    m_ylim = value
                Else
                    m_ylim = "c(" + value + ")"
                End If
            End Set
        End Property
        Private m_ylim As String = ""


        ''' <summary>
        ''' Only non-empty arguments are added, in the order projection, orientation, xlim, ylim.
        ''' With the defaults the result is coord_map(projection="mercator") + followed by CR LF.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String = ""

                R += "coord_map("
                ' projection is written without adding quotes, which is why the stored default
                ' includes them.
                If projection <> "" Then R += "projection=" + projection + ", "
                If orientation <> "" Then R += "orientation=" + orientation + ", "
                If Me.xlim <> "" Then R += "xlim=" + Me.xlim + ", "
                If Me.ylim <> "" Then R += "ylim=" + Me.ylim + ", "
                ' If every property is empty there is no trailing ", " to cut, and the result is
                ' coord_map() with the closing text appended.
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                R += ") + " + vbCrLf

                Return R
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Emits a call to coord_proj from the ggalt package, with a projection string, an ellipsoid
    ''' name, two logical flags and optional limits.
    ''' </summary>
    <Serializable()> Public Class coord_proj
        Public parent As DataClass.Plot
        Public ReadOnly Property Text() As String
            Get
                Return "coord_proj"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                ' Shares the map image with the other two coordinate classes.
                Return "/Norvetix;component/Images/coord_map.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Similar to coord_map but uses the PROJ.4 library/package for projection transformation."
            End Get
        End Property

'#Description:the projection string passed on to the proj function. For more information about these arguments see the proj man page.
        Public Property proj() As String
            Get
                Return m_proj
            End Get
            Set(value As String)
                m_proj = value
            End Set
        End Property
        ''' <summary>
        ''' Written raw after proj=, so a PROJ.4 string must be given with its own R quotes, e.g.
        ''' "+proj=robin" inside double quotes.
        ''' </summary>
        Private m_proj As String = ""

'#Description:parameter passed to rgdal::showP4 e.g. "WGS84" or "GRS80".
        Public Property ellps_default() As String
            Get
                Return m_ellps_default
            End Get
            Set(value As String)
                m_ellps_default = value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to the quoted R string "sphere". Clearing it to empty drops the ellps.default
        ''' argument from the call.
        ''' </summary>
        Private m_ellps_default As String = ChrW(34) + "sphere" + ChrW(34)

'#Description:logical, should point in the graphic device be transformed from projected coordinates (layer in projected coordinates) to geographical coordinates (represented by axis labels)? An inversion in this direction would lead be necessary, for instance, to represent latitude and longitude graticules on layers in projected coordinates in a map layout.
        Public Property inverse() As Boolean
            Get
                Return m_inverse
            End Get
            Set(value As Boolean)
                m_inverse = value
            End Set
        End Property
        ''' <summary>
        ''' Starts as False, so the default call contains inverse=FALSE.
        ''' </summary>
        Private m_inverse As Boolean = False

'#Description:logical should point in the graphic device be in degrees if unprojected with inverse. South latitudes and West longitudes will be signed. This is particularly relevant to projections such as "+proj=eqc +a=180/pi +b=180/pi +lat_0=-90".
        Public Property degrees() As Boolean
            Get
                Return m_degrees
            End Get
            Set(value As Boolean)
                m_degrees = value
            End Set
        End Property
        ''' <summary>
        ''' Starts as True, so the default call contains degrees=TRUE.
        ''' </summary>
        Private m_degrees As Boolean = True

'#Description:Limits for the x and y axes.
        Public Property xlim() As String
            Get
                Return m_xlim
            End Get
            Set(value As String)
                ' Same c(...) normalisation as the other limit properties.
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_xlim = value
                ElseIf value = "" Then
                    m_xlim = value
                Else
                    m_xlim = "c(" + value + ")"
                End If
            End Set
        End Property
        Private m_xlim As String = ""

        Public Property ylim() As String
            Get
                Return m_ylim
            End Get
            Set(value As String)
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_ylim = value
                ElseIf value = "" Then
                    m_ylim = value
                Else
                    m_ylim = "c(" + value + ")"
                End If
            End Set
        End Property
        Private m_ylim As String = ""

        ''' <summary>
        ''' With the defaults, proj is empty and skipped, giving
        ''' ggalt::coord_proj(ellps.default="sphere", inverse=FALSE, degrees=TRUE) + and a line
        ''' break.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String = ""

                ' The call is written with the package namespace prefix, so the generated R refers
                ' to ggalt explicitly instead of relying on an attached function name.
                R += "ggalt::coord_proj("
                If proj <> "" Then R += "proj=" + proj + ", "
                ' The property name uses an underscore, but the R argument is written with a dot
                ' as ellps.default.
                If ellps_default <> "" Then R += "ellps.default=" + ellps_default + ", "
                ' inverse and degrees are always emitted, so the argument list never ends up empty
                ' and the trim below always has a separator to remove.
                If inverse = True Then R += "inverse=TRUE, " Else R += "inverse=FALSE, "
                If degrees = True Then R += "degrees=TRUE, " Else R += "degrees=FALSE, "
                If Me.xlim <> "" Then R += "xlim=" + Me.xlim + ", "
                If Me.ylim <> "" Then R += "ylim=" + Me.ylim + ", "
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                R += ") + " + vbCrLf

                Return R
            End Get
        End Property

    End Class


#End Region

#Region "Scales"


    ''' <summary>
    ''' Emits labs(...) for the plot title, subtitle, caption and axis titles. Each text has an
    ''' AsChar flag that decides whether it becomes a quoted R string or is pasted in as an R
    ''' expression.
    ''' </summary>
    <Serializable()> Public Class labs
        Public parent As DataClass.Plot
        Public ReadOnly Property Text() As String
            Get
                Return "labs"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/scales/labs.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                ' Display text for this element; it has no part in the generated R.
                Return "Change axis labels And plot title"
            End Get
        End Property

        ''' <summary>
        ''' True wraps Subtitle in double quotes in the output; False writes it raw so it can hold
        ''' an R expression.
        ''' </summary>
        Public Property AsCharSubtitle() As Boolean
            Get
                Return m_AsCharSubtitle
            End Get
            Set(value As Boolean)
                m_AsCharSubtitle = value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to True, so plain text is quoted unless this is turned off.
        ''' </summary>
        Private m_AsCharSubtitle As Boolean = True

        ''' <summary>
        ''' Same rule as AsCharSubtitle, applied to Caption.
        ''' </summary>
        Public Property AsCharCaption() As Boolean
            Get
                Return m_AsCharCaption
            End Get
            Set(value As Boolean)
                m_AsCharCaption = value
            End Set
        End Property
        Private m_AsCharCaption As Boolean = True

        Public Property Subtitle() As String
            Get
                Return m_Subtitle
            End Get
            Set(value As String)
                m_Subtitle = value
            End Set
        End Property
        ''' <summary>
        ''' An empty subtitle is left out of the call entirely.
        ''' </summary>
        Private m_Subtitle As String = ""

        Public Property Caption() As String
            Get
                Return m_Caption
            End Get
            Set(value As String)
                m_Caption = value
            End Set
        End Property
        Private m_Caption As String = ""

        ''' <summary>
        ''' Controls quoting of title in the same way as the other AsChar flags.
        ''' </summary>
        Public Property AsCharTitle() As Boolean
            Get
                Return m_AsCharTitle
            End Get
            Set(value As Boolean)
                m_AsCharTitle = value
            End Set
        End Property
        Private m_AsCharTitle As Boolean = True

        ''' <summary>
        ''' Controls quoting of the x axis title.
        ''' </summary>
        Public Property AsCharX() As Boolean
            Get
                Return m_AsCharX
            End Get
            Set(value As Boolean)
                m_AsCharX = value
            End Set
        End Property
        Private m_AsCharX As Boolean = True

        ''' <summary>
        ''' Controls quoting of the y axis title.
        ''' </summary>
        Public Property AsCharY() As Boolean
            Get
                Return m_AsCharY
            End Get
            Set(value As Boolean)
                m_AsCharY = value
            End Set
        End Property
        Private m_AsCharY As Boolean = True

        Public Property title() As String
            Get
                Return m_title
            End Get
            Set(value As String)
                m_title = value
            End Set
        End Property
        Private m_title As String = ""

        ''' <summary>
        ''' The x axis title text. Empty means no x= argument is written.
        ''' </summary>
        Public Property x() As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property
        Private m_x As String = ""

        Public Property y() As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property
        Private m_y As String = ""

        ''' <summary>
        ''' Adds title, subtitle, caption, x and y in that order, each only when non-empty. Because
        ''' the R arguments are named, this order does not change the result. With title "Sales"
        ''' quoted and y "expression(mu)" unquoted the output is labs(title="Sales",
        ''' y=expression(mu)) + and a line break.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String = ""

                R += "labs("
                ' An empty title is skipped whatever AsCharTitle is set to.
                If title <> "" Then
                    ' Quoted form: title Sales becomes title="Sales". The text is placed between
                    ' the quotes as is.
                    If AsCharTitle Then
                        R += "title=" + ChrW(34) + title + ChrW(34) + ", "
                    Else
                        ' Raw form: the value goes into R unchanged, so it must be valid R, e.g.
                        ' paste("a", "b").
                        R += "title=" + (title) + ", "
                    End If
                End If
                ' Same quoted-or-raw choice as title, using AsCharSubtitle.
                If Subtitle <> "" Then
                    If AsCharSubtitle Then
                        R += "subtitle=" + ChrW(34) + Subtitle + ChrW(34) + ", "
                    Else
                        R += "subtitle=" + (Subtitle) + ", "
                    End If
                End If
                ' Same quoted-or-raw choice, using AsCharCaption.
                If Caption <> "" Then
                    If AsCharCaption Then
                        R += "caption=" + ChrW(34) + Caption + ChrW(34) + ", "
                    Else
                        R += "caption=" + (Caption) + ", "
                    End If
                End If
                ' Same quoted-or-raw choice, using AsCharX.
                If x <> "" Then
                    If AsCharX Then
                        R += "x=" + ChrW(34) + x + ChrW(34) + ", "
                    Else
                        R += "x=" + (x) + ", "
                    End If
                End If
                ' Same quoted-or-raw choice, using AsCharY.
                If y <> "" Then
                    If AsCharY Then
                        R += "y=" + ChrW(34) + y + ChrW(34) + ", "
                    Else
                        R += "y=" + (y) + ", "
                    End If
                End If
                ' Removes the separator after the last argument that was added.
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                R += ") + " + vbCrLf
                ' When all five texts are empty the string is "labs() + " and a line break. It is
                ' replaced with an empty string so the plot gets no empty labs layer.
                If R.StartsWith("labs()") Then R = ""

                Return R
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Emits xlim(...) from a single limits string, or nothing when that string is empty.
    ''' </summary>
    <Serializable()> Public Class xlim
        Public parent As DataClass.Plot
        Public ReadOnly Property Text() As String
            Get
                Return "xlim"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/scales/scale_x.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                ' Display text only; the generated code comes from RCode.
                Return "Function To Set the x axis limits."
            End Get
        End Property

        ''' <summary>
        ''' Unlike the coordinate limits, this value is stored and used exactly as typed, with no
        ''' c(...) wrapping. "0, 100" becomes xlim(0, 100).
        ''' </summary>
        Public Property lim() As String
            Get
                Return m_lim
            End Get
            Set(value As String)
                m_lim = value
            End Set
        End Property
        Private m_lim As String = ""

        ''' <summary>
        ''' The call is produced only when lim has a value; otherwise the property returns an empty
        ''' string and adds nothing.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String = ""

                ' One line of R ending in " + " and a line break, e.g. xlim(0, 100) + for lim "0,
                ' 100".
                If lim <> "" Then R += "xlim(" + lim + ") + " + vbCrLf

                Return R
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The y counterpart of the xlim class: one optional ylim(...) call built from an unprocessed
    ''' limits string.
    ''' </summary>
    <Serializable()> Public Class ylim
        Public parent As DataClass.Plot
        Public ReadOnly Property Text() As String
            Get
                Return "ylim"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/scales/scale_y.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Function To Set the y axis limits."
            End Get
        End Property

        ''' <summary>
        ''' Used verbatim: "-1, 1" becomes ylim(-1, 1).
        ''' </summary>
        Public Property lim() As String
            Get
                Return m_lim
            End Get
            Set(value As String)
                m_lim = value
            End Set
        End Property
        Private m_lim As String = ""


        ''' <summary>
        ''' Returns an empty string when lim is empty, so an unset y limit leaves no trace in the
        ''' output.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String = ""

                ' Same format as xlim, with ylim as the function name.
                If lim <> "" Then R += "ylim(" + lim + ") + " + vbCrLf

                Return R
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Emits scale_x_discrete(...) for a discrete x axis. Some values are quoted by RCode and
    ''' others are pasted in as R expressions, and two logical flags are always written.
    ''' </summary>
    <Serializable()> Public Class scale_x_discrete
        Public parent As DataClass.Plot
        Public ReadOnly Property Text() As String
            Get
                Return "scale_x_discrete"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/scales/scale_x.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Discrete scale constructor."
            End Get
        End Property

        ''' <summary>
        ''' The axis title, which RCode wraps in double quotes, so it is given as plain text.
        ''' </summary>
        Public Property name() As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Private m_name As String = ""

        ''' <summary>
        ''' Written raw after breaks=, so it must be R code such as c("a", "b").
        ''' </summary>
        Public Property breaks() As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
            End Set
        End Property
        Private m_breaks As String = ""

        ''' <summary>
        ''' Written raw, so it can be a vector or a function call.
        ''' </summary>
        Public Property labels() As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Private m_labels As String = ""

        ''' <summary>
        ''' Written raw with no c(...) wrapping, unlike the continuous scale limits.
        ''' </summary>
        Public Property limits() As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Private m_limits As String = ""

        ''' <summary>
        ''' Written raw, e.g. c(0, 0.6).
        ''' </summary>
        Public Property expand() As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        Private m_expand As String = ""

        Public Property position() As String
            Get
                Return m_position
            End Get
            Set(value As String)
                m_position = value
            End Set
        End Property
        ''' <summary>
        ''' Plain text that RCode quotes, so the default produces position="bottom".
        ''' </summary>
        Private m_position As String = "bottom"

        Public Property na_translate() As Boolean
            Get
                Return m_na_translate
            End Get
            Set(value As Boolean)
                m_na_translate = value
            End Set
        End Property
        ''' <summary>
        ''' Starts as True and is always written as TRUE or FALSE.
        ''' </summary>
        Private m_na_translate As Boolean = True

        Public Property na_value() As String
            Get
                Return m_na_value
            End Get
            Set(value As String)
                m_na_value = value
            End Set
        End Property
        ''' <summary>
        ''' RCode adds quotes around this value, except NA, which is written as the R missing value.
        ''' </summary>
        Private m_na_value As String = "NA"

        Public Property drop() As Boolean
            Get
                Return m_drop
            End Get
            Set(value As Boolean)
                m_drop = value
            End Set
        End Property
        Private m_drop As Boolean = True

        ''' <summary>
        ''' With the defaults the result is scale_x_discrete(position="bottom", na.translate=TRUE,
        ''' na.value=NA, drop=TRUE) + and a line break. Arguments come out in a fixed order and each
        ''' string one is skipped when empty.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String = ""

                R += "scale_x_discrete("
                ' name is quoted here, so typing Group yields name="Group".
                If name <> "" Then R += "name=" + ChrW(34) + name + ChrW(34) + ", "
                ' breaks, labels, limits and expand are written without quotes and must already be
                ' valid R.
                If breaks <> "" Then R += "breaks=" + breaks + ", "
                If labels <> "" Then R += "labels=" + labels + ", "
                If limits <> "" Then R += "limits=" + limits + ", "
                If expand <> "" Then R += "expand=" + expand + ", "
                If position <> "" Then R += "position=" + ChrW(34) + position + ChrW(34) + ", "
                ' The R argument names use dots (na.translate, na.value), although the properties
                ' use underscores.
                If na_translate = True Then R += "na.translate=TRUE, " Else R += "na.translate=FALSE, "
                ' The literal text NA is written unquoted as R's missing value. Any other
                ' non-empty text is quoted, e.g. grey50 becomes na.value="grey50". An empty value
                ' drops the argument.
                If na_value = "NA" Then
                    R += "na.value=NA, "
                ElseIf na_value <> "" Then
                    R += "na.value=" + ChrW(34) + na_value + ChrW(34) + ", "
                End If
                ' drop is always written, and it is the last argument, so the trim below always
                ' removes the ", " after it.
                If drop = True Then R += "drop=TRUE, " Else R += "drop=FALSE, "
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                R += ") + " + vbCrLf
                If R.StartsWith("scale_x_discrete()") Then R = ""

                Return R
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The y axis twin of scale_x_discrete. Its members and RCode rules match the x version; only
    ''' the function name and the default position differ.
    ''' </summary>
    <Serializable()> Public Class scale_y_discrete
        Public parent As DataClass.Plot
        Public ReadOnly Property Text() As String
            Get
                Return "scale_y_discrete"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/scales/scale_y.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                ' Display text only; it is the same text as for the x discrete scale.
                Return "Discrete scale constructor."
            End Get
        End Property

        ''' <summary>
        ''' Quoted by RCode, like the x version.
        ''' </summary>
        Public Property name() As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Private m_name As String = ""

        Public Property breaks() As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
            End Set
        End Property
        Private m_breaks As String = ""

        Public Property labels() As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Private m_labels As String = ""

        Public Property limits() As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Private m_limits As String = ""

        Public Property expand() As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        Private m_expand As String = ""

        Public Property position() As String
            Get
                Return m_position
            End Get
            Set(value As String)
                m_position = value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to left, written as position="left".
        ''' </summary>
        Private m_position As String = "left"

        Public Property na_translate() As Boolean
            Get
                Return m_na_translate
            End Get
            Set(value As Boolean)
                m_na_translate = value
            End Set
        End Property
        Private m_na_translate As Boolean = True

        Public Property na_value() As String
            Get
                Return m_na_value
            End Get
            Set(value As String)
                m_na_value = value
            End Set
        End Property
        ''' <summary>
        ''' Same special handling as in the x version: NA stays unquoted, other text is quoted,
        ''' empty is omitted.
        ''' </summary>
        Private m_na_value As String = "NA"

        Public Property drop() As Boolean
            Get
                Return m_drop
            End Get
            Set(value As Boolean)
                m_drop = value
            End Set
        End Property
        Private m_drop As Boolean = True

        ''' <summary>
        ''' With the defaults this gives scale_y_discrete(position="left", na.translate=TRUE,
        ''' na.value=NA, drop=TRUE) + and a line break.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String = ""

                R += "scale_y_discrete("
                If name <> "" Then R += "name=" + ChrW(34) + name + ChrW(34) + ", "
                If breaks <> "" Then R += "breaks=" + breaks + ", "
                If labels <> "" Then R += "labels=" + labels + ", "
                If limits <> "" Then R += "limits=" + limits + ", "
                If expand <> "" Then R += "expand=" + expand + ", "
                If position <> "" Then R += "position=" + ChrW(34) + position + ChrW(34) + ", "
                If na_translate = True Then R += "na.translate=TRUE, " Else R += "na.translate=FALSE, "
                ' NA is written bare, any other non-empty value is wrapped in quotes.
                If na_value = "NA" Then
                    R += "na.value=NA, "
                ElseIf na_value <> "" Then
                    R += "na.value=" + ChrW(34) + na_value + ChrW(34) + ", "
                End If
                ' Always appended as the final argument before the trim.
                If drop = True Then R += "drop=TRUE, " Else R += "drop=FALSE, "
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                R += ") + " + vbCrLf
                If R.StartsWith("scale_y_discrete()") Then R = ""

                Return R
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Emits scale_x_continuous(...) for a continuous x axis. Apart from name and position, every
    ''' argument is pasted in raw. limits is the only property whose setter rewrites its input.
    ''' </summary>
    <Serializable()> Public Class scale_x_continuous
        Public parent As DataClass.Plot
        Public ReadOnly Property Text() As String
            Get
                Return "scale_x_continuous"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/scales/scale_x.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Continuous position scale"
            End Get
        End Property

        ''' <summary>
        ''' Quoted by RCode, so it is plain title text.
        ''' </summary>
        Public Property name() As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Private m_name As String = ""

        Public Property breaks() As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
            End Set
        End Property
        Private m_breaks As String = ""

        ''' <summary>
        ''' Written raw as minor_breaks. Unlike na_value and sec_axis, this R argument name keeps
        ''' its underscore.
        ''' </summary>
        Public Property minor_breaks() As String
            Get
                Return m_minor_breaks
            End Get
            Set(value As String)
                m_minor_breaks = value
            End Set
        End Property
        Private m_minor_breaks As String = ""

        Public Property labels() As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Private m_labels As String = ""

        ''' <summary>
        ''' Stores a c(...) vector or an empty string, so RCode can paste it directly after limits=.
        ''' </summary>
        Public Property limits() As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                ' A ready-made c(...) value is kept; for example "c(0, 50)" is unchanged.
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                ElseIf value = "" Then
                    m_limits = value
                Else
                    ' Bare bounds are wrapped, so "0, 50" is stored as "c(0, 50)".
                    m_limits = "c(" + value + ")"
                End If
            End Set
        End Property
        Private m_limits As String = ""

        Public Property oob() As String
            Get
                Return m_oob
            End Get
            Set(value As String)
                m_oob = value
            End Set
        End Property
        ''' <summary>
        ''' Holds an R function reference, written unquoted as oob=scales::censor.
        ''' </summary>
        Private m_oob As String = "scales::censor"

        Public Property expand() As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' Written raw, e.g. c(0, 0) to remove padding.
        ''' </summary>
        Private m_expand As String = ""

        Public Property na_value() As String
            Get
                Return m_na_value
            End Get
            Set(value As String)
                m_na_value = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike the discrete scales, this value is written raw with no NA special case. A colour
        ''' name must therefore include its own quotes.
        ''' </summary>
        Private m_na_value As String = ""

        Public Property trans() As String
            Get
                Return m_trans
            End Get
            Set(value As String)
                m_trans = value
            End Set
        End Property
        ''' <summary>
        ''' Stored with its quotes included because RCode pastes trans raw, giving trans="identity".
        ''' </summary>
        Private m_trans As String = ChrW(34) + "identity" + ChrW(34)

        Public Property position() As String
            Get
                Return m_position
            End Get
            Set(value As String)
                m_position = value
            End Set
        End Property
        ''' <summary>
        ''' Plain text that RCode quotes, so the default produces position="bottom".
        ''' </summary>
        Private m_position As String = "bottom"

        Public Property sec_axis() As String
            Get
                Return m_sec_axis
            End Get
            Set(value As String)
                m_sec_axis = value
            End Set
        End Property
        ''' <summary>
        ''' Written raw as sec.axis, so it holds an R call such as sec_axis(~ . * 2).
        ''' </summary>
        Private m_sec_axis As String = ""

        ''' <summary>
        ''' With the defaults the result is scale_x_continuous(oob=scales::censor, trans="identity",
        ''' position="bottom") + and a line break. Arguments come out in a fixed order, and only
        ''' name and position get quotes added here.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String = ""

                R += "scale_x_continuous("
                If name <> "" Then R += "name=" + ChrW(34) + name + ChrW(34) + ", "
                If breaks <> "" Then R += "breaks=" + breaks + ", "
                If minor_breaks <> "" Then R += "minor_breaks=" + minor_breaks + ", "
                If labels <> "" Then R += "labels=" + labels + ", "
                If limits <> "" Then R += "limits=" + limits + ", "
                ' oob, expand, na_value, trans and sec_axis are pasted unquoted, so each must be
                ' valid R on its own.
                If oob <> "" Then R += "oob=" + oob + ", "
                If expand <> "" Then R += "expand=" + expand + ", "
                If na_value <> "" Then R += "na.value=" + na_value + ", "
                If trans <> "" Then R += "trans=" + trans + ", "
                ' position is quoted here, so the stored value must not already contain quotes.
                If position <> "" Then R += "position=" + ChrW(34) + position + ChrW(34) + ", "
                If sec_axis <> "" Then R += "sec.axis=" + sec_axis + ", "
                ' Removes the ", " after the last argument that was written.
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                R += ") + " + vbCrLf
                ' The call becomes empty only if oob, trans and position have all been cleared
                ' along with every other field. Then "scale_x_continuous() + " is replaced by an
                ' empty string.
                If R.StartsWith("scale_x_continuous()") Then R = ""

                Return R
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The y axis twin of scale_x_continuous, with the same properties and output rules; only the
    ''' function name and the default position differ.
    ''' </summary>
    <Serializable()> Public Class scale_y_continuous
        Public parent As DataClass.Plot
        Public ReadOnly Property Text() As String
            Get
                Return "scale_y_continuous"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/scales/scale_y.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                ' Display text only, the same as for the x continuous scale.
                Return "Continuous position scale"
            End Get
        End Property

        Public Property name() As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Private m_name As String = ""

        Public Property breaks() As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
            End Set
        End Property
        Private m_breaks As String = ""

        Public Property minor_breaks() As String
            Get
                Return m_minor_breaks
            End Get
            Set(value As String)
                m_minor_breaks = value
            End Set
        End Property
        Private m_minor_breaks As String = ""

        Public Property labels() As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Private m_labels As String = ""

        ''' <summary>
        ''' Same c(...) normalisation as the x version: "1,10" becomes "c(1,10)".
        ''' </summary>
        Public Property limits() As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                ElseIf value = "" Then
                    m_limits = value
                Else
                    m_limits = "c(" + value + ")"
                End If
            End Set
        End Property
        Private m_limits As String = ""

        Public Property oob() As String
            Get
                Return m_oob
            End Get
            Set(value As String)
                m_oob = value
            End Set
        End Property
        ''' <summary>
        ''' Written unquoted as oob=scales::censor unless cleared.
        ''' </summary>
        Private m_oob As String = "scales::censor"

        Public Property expand() As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        Private m_expand As String = ""

        Public Property na_value() As String
            Get
                Return m_na_value
            End Get
            Set(value As String)
                m_na_value = value
            End Set
        End Property
        Private m_na_value As String = ""

        Public Property trans() As String
            Get
                Return m_trans
            End Get
            Set(value As String)
                m_trans = value
            End Set
        End Property
        ''' <summary>
        ''' Includes its own quotes because it is pasted in raw.
        ''' </summary>
        Private m_trans As String = ChrW(34) + "identity" + ChrW(34)

        Public Property position() As String
            Get
                Return m_position
            End Get
            Set(value As String)
                m_position = value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to left, written as position="left".
        ''' </summary>
        Private m_position As String = "left"

        Public Property sec_axis() As String
            Get
                Return m_sec_axis
            End Get
            Set(value As String)
                m_sec_axis = value
            End Set
        End Property
        Private m_sec_axis As String = ""


        ''' <summary>
        ''' With the defaults this gives scale_y_continuous(oob=scales::censor, trans="identity",
        ''' position="left") + and a line break.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String = ""

                R += "scale_y_continuous("
                If name <> "" Then R += "name=" + ChrW(34) + name + ChrW(34) + ", "
                If breaks <> "" Then R += "breaks=" + breaks + ", "
                If minor_breaks <> "" Then R += "minor_breaks=" + minor_breaks + ", "
                If labels <> "" Then R += "labels=" + labels + ", "
                If limits <> "" Then R += "limits=" + limits + ", "
                If oob <> "" Then R += "oob=" + oob + ", "
                If expand <> "" Then R += "expand=" + expand + ", "
                ' Written raw, so a missing-value colour must be given with its own quotes.
                If na_value <> "" Then R += "na.value=" + na_value + ", "
                If trans <> "" Then R += "trans=" + trans + ", "
                If position <> "" Then R += "position=" + ChrW(34) + position + ChrW(34) + ", "
                If sec_axis <> "" Then R += "sec.axis=" + sec_axis + ", "
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                R += ") + " + vbCrLf
                ' Like the x version, the output is dropped only when every argument is empty.
                If R.StartsWith("scale_y_continuous()") Then R = ""

                Return R
            End Get
        End Property

    End Class

#End Region

End Class
