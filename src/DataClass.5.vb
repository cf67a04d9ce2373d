' Models ggplot2 layer types as serializable classes nested in DataClass. Each class keeps its
' settings in private fields behind plain properties, and its read-only RCode property turns them
' into one R layer call. The constructors shown take the owning Plot and create a geom_aes tied to
' the layer. RCode then reads that geom_aes for the data argument, the aes() mapping and the fixed
' aesthetics, appends the position object's own RCode, and then adds the layer's parameters in a
' fixed order. Each call ends with " + " and a newline so successive layers can be chained into
' one plot expression. Text, Image and ToolTip give a display name, an image resource path and a
' short description where a class defines them.
Partial Public Class DataClass


    Partial Public Class geom_col

        ''' <summary>
        ''' A plain flag with no side effects. None of the RCode getters shown reads it, so any
        ''' skipping of disabled layers has to happen in whatever code collects the RCode strings.
        ''' </summary>
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' A fixed description shown to the user; nothing in RCode depends on it.
        ''' </summary>
        ReadOnly Property ToolTip As String
            Get
                Return "Bars where heights represent values in the data"
            End Get
        End Property

        ''' <summary>
        ''' RCode dereferences this object several times without a null check, so assigning Nothing
        ''' here makes a later RCode call throw a NullReferenceException.
        ''' </summary>
        Public Property aes() As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' RCode appends whatever position.RCode returns directly, with no separator of its own.
        ''' That text therefore has to carry its own trailing ", " if the next argument is to follow
        ''' it cleanly.
        ''' </summary>
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Written unquoted as width=&lt;value&gt;, so it must already be a valid R expression such
        ''' as 0.9. An empty string leaves the argument out, and so does Nothing, because VB's
        ''' string comparison treats Nothing as equal to "".
        ''' </summary>
        Public Property width() As String
            Get
                Return m_width
            End Get
            Set(value As String)
                m_width = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the string settings, this flag is never omitted: RCode always writes na.rm=TRUE
        ''' or na.rm=FALSE.
        ''' </summary>
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text rather than Boolean so it can be empty, which omits the argument, or carry
        ''' any R value such as TRUE, FALSE or NA. It is inserted unquoted.
        ''' </summary>
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        ''' <summary>
        ''' Always written out as inherit.aes=TRUE or inherit.aes=FALSE. Because this step always
        ''' appends something, it is what guarantees the final trailing-separator trim in RCode.
        ''' </summary>
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property


        ''' <summary>
        ''' Builds the call left to right, with every piece ending in ", ", and trims the last
        ''' separator before closing. For example, take no data, an aes string of "x=a, y=b, ", a
        ''' position text P, width "0.9", na_rm False, an empty show_legend and inherit_aes True.
        ''' The result is "geom_col(aes(x=a, y=b), " then P then "width=0.9, na.rm=FALSE,
        ''' inherit.aes=TRUE) + " followed by a newline.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim Code As String = ""

                Code = Code & "geom_col("
                ' Only aes.Data is tested for being non-empty; the text actually written is
                ' aes.DataFinal, a separate member of geom_aes.
                If aes.Data <> "" Then Code = Code & "data=" & aes.DataFinal & ", "

                ' The aes() wrapper is added only when geom_aes reports at least one mapped
                ' aesthetic. With none, no empty aes() appears in the call.
                Dim aes_str As String = aes.GetAESProperties
                If aes_str <> "" Then
                    Code = Code & "aes(" & aes_str
                    ' Removes a trailing ", " left by the aes string so the closing parenthesis of
                    ' aes() does not follow a comma. The check looks at the whole Code, but
                    ' aes_str was just appended, so only that string's tail can be cut.
                    If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                    Code = Code & "), "
                End If

                ' Appended as it comes with no separator or trimming, so geom_aes must return it
                ' already in "name=value, " form.
                Dim nonaes_str As String = aes.GetNonAESProperties
                If nonaes_str <> "" Then Code = Code & nonaes_str

                Code = Code & position.RCode

                If width <> "" Then Code = Code & "width=" & width & ", "

                ' Both branches append, so the generated call always states na.rm explicitly
                ' rather than relying on the R default.
                If na_rm = True Then Code = Code & "na.rm=TRUE, " Else Code = Code & "na.rm=FALSE, "

                If show_legend <> "" Then Code = Code & "show.legend=" & show_legend & ", "

                If inherit_aes = True Then Code = Code & "inherit.aes=TRUE, " Else Code = Code & "inherit.aes=FALSE, "

                ' The inherit.aes step always ends in ", ", so this trim always fires and removes
                ' the final separator before the call's closing parenthesis.
                If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                ' The trailing " + " and newline let the caller concatenate layer strings directly
                ' after the ggplot() call. Whatever comes after the last layer must therefore be
                ' another term of the plot expression.
                Code = Code & ") + " & vbNewLine
                Return Code
            End Get

        End Property

    End Class

    ''' <summary>
    ''' Settings for a heatmap layer of 2d bin counts. It defaults to identity position, stat
    ''' "bin2d", 30 bins, no binwidth and drop on.
    ''' </summary>
    <Serializable()> Public Class geom_bin2d

        ''' <summary>
        ''' Set by the constructor. It is a plain field of a Serializable class, so it is serialized
        ''' along with the layer and the Plot it refers to must also be serializable.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Defaults to True for a new layer; only the IsEnabled property reads or writes it.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        ''' <summary>
        ''' Each new layer gets its own ggPosition instance, so changing one layer's position object
        ''' does not affect another layer.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_stat As String = "bin2d"
        ''' <summary>
        ''' The integer literal 30 is implicitly converted to the String "30", which RCode later
        ''' writes unquoted as bins=30.
        ''' </summary>
        Private m_bins As String = 30
        ''' <summary>
        ''' Empty by default, so RCode leaves binwidth out unless the user supplies one.
        ''' </summary>
        Private m_binwidth As String = ""
        Private m_drop As Boolean = True
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' Stores the owning Plot and creates the geom_aes, passing the layer itself. The
        ''' assignment goes through the aes property, so aes is set from construction onward unless
        ''' reassigned.
        ''' </summary>
        Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("bind2d", Me)

        End Sub

        ''' <summary>
        ''' Display name only; RCode writes geom_bin2d regardless of this text.
        ''' </summary>
        ReadOnly Property Text As String
            Get
                Return "geom_bin_2d"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                ' WPF pack path to an image resource inside the Norvetix assembly.
                Return "/Norvetix;component/Images/geom_bin2d.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Heatmap of 2d bin counts"
            End Get
        End Property

        Public Property aes() As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Held as text so that an empty value can mean "omit the argument"; any non-empty value is
        ''' written unquoted.
        ''' </summary>
        Public Property bins() As String
            Get
                Return m_bins
            End Get
            Set(value As String)
                m_bins = value
            End Set
        End Property

        Public Property binwidth() As String
            Get
                Return m_binwidth
            End Get
            Set(value As String)
                m_binwidth = value
            End Set
        End Property

        ''' <summary>
        ''' Always emitted by RCode as drop=TRUE or drop=FALSE.
        ''' </summary>
        Public Property drop() As Boolean
            Get
                Return m_drop
            End Get
            Set(value As Boolean)
                m_drop = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property


        ''' <summary>
        ''' Follows the same build-then-trim pattern as the other layers, with stat, bins, binwidth
        ''' and drop inserted after the position text. With all defaults and no data or aesthetics,
        ''' the result is "geom_bin2d(" then the position text then "stat="bin2d", bins=30,
        ''' drop=TRUE, na.rm=FALSE, inherit.aes=TRUE) + " and a newline.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim Code As String = ""

                Code = Code & "geom_bin2d("
                If aes.Data <> "" Then Code = Code & "data=" & aes.DataFinal & ", "

                Dim aes_str As String = aes.GetAESProperties
                If aes_str <> "" Then
                    Code = Code & "aes(" & aes_str
                    If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                    Code = Code & "), "
                End If

                Dim nonaes_str As String = aes.GetNonAESProperties
                If nonaes_str <> "" Then Code = Code & nonaes_str

                Code = Code & position.RCode

                ' The code adds the double quotes around stat itself, so the stored value must be
                ' a bare name such as bin2d without quotes of its own.
                If stat <> "" Then Code = Code & "stat=""" & stat & """, "

                If bins <> "" Then Code = Code & "bins=" & bins & ", "

                ' binwidth is written independently of bins. When both are non-empty, both
                ' arguments appear in the call.
                If binwidth <> "" Then Code = Code & "binwidth=" & binwidth & ", "

                If drop = True Then Code = Code & "drop=TRUE, " Else Code = Code & "drop=FALSE, "

                If na_rm = True Then Code = Code & "na.rm=TRUE, " Else Code = Code & "na.rm=FALSE, "

                If show_legend <> "" Then Code = Code & "show.legend=" & show_legend & ", "

                If inherit_aes = True Then Code = Code & "inherit.aes=TRUE, " Else Code = Code & "inherit.aes=FALSE, "

                If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                Code = Code & ") + " & vbNewLine
                Return Code
            End Get

        End Property

    End Class

    ''' <summary>
    ''' Settings for a box-and-whiskers layer. It defaults to a dodge position, stat "boxplot",
    ''' notch off, notchwidth 0.5, coef 1.5 and no outlier styling.
    ''' </summary>
    <Serializable()> Public Class geom_boxplot

        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        ''' <summary>
        ''' This is the only layer in this file that starts from a dodge position rather than
        ''' identity.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("dodge")
        Private m_stat As String = "boxplot"
        ''' <summary>
        ''' The outlier settings start empty, so RCode omits them by default. When set, they are
        ''' written unquoted, so a colour needs its own R quotes, as in "red" including the quote
        ''' characters.
        ''' </summary>
        Private m_outlier_colour As String = ""
        Private m_outlier_fill As String = ""
        Private m_outlier_shape As String = ""
        Private m_outlier_size As String = ""
        Private m_outlier_stroke As String = ""
        Private m_notch As Boolean = False
        ''' <summary>
        ''' Stored as text and written as notchwidth=0.5 even while notch is False, because RCode
        ''' checks only that it is non-empty.
        ''' </summary>
        Private m_notchwidth As String = "0.5"
        Private m_varwidth As Boolean = False
        ''' <summary>
        ''' The default "1.5" is emitted as coef=1.5. Clearing it to an empty string drops the
        ''' argument from the call.
        ''' </summary>
        Private m_Coef As String = "1.5"
        Private m_outlier_alpha As String = ""
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' Stores the owning Plot and attaches a geom_aes built for this layer, set through the aes
        ''' property.
        ''' </summary>
        Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("boxplot", Me)
        End Sub

        ReadOnly Property Text As String
            Get
                Return "geom_boxplot"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_boxplot.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Box and whiskers plot"
            End Get
        End Property

        Public Property aes() As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Written as outlier.colour=&lt;value&gt; with no quoting added, so the value must already
        ''' be a valid R expression.
        ''' </summary>
        Public Property outlier_colour() As String
            Get
                Return m_outlier_colour
            End Get
            Set(value As String)
                m_outlier_colour = value
            End Set
        End Property

        Public Property outlier_fill() As String
            Get
                Return m_outlier_fill
            End Get
            Set(value As String)
                m_outlier_fill = value
            End Set
        End Property

        Public Property outlier_shape() As String
            Get
                Return m_outlier_shape
            End Get
            Set(value As String)
                m_outlier_shape = value
            End Set
        End Property

        Public Property outlier_size() As String
            Get
                Return m_outlier_size
            End Get
            Set(value As String)
                m_outlier_size = value
            End Set
        End Property

        Public Property outlier_stroke() As String
            Get
                Return m_outlier_stroke
            End Get
            Set(value As String)
                m_outlier_stroke = value
            End Set
        End Property

        ''' <summary>
        ''' Always emitted, unlike notchwidth, which depends only on being non-empty.
        ''' </summary>
        Public Property notch() As Boolean
            Get
                Return m_notch
            End Get
            Set(value As Boolean)
                m_notch = value
            End Set
        End Property

        Public Property notchwidth() As String
            Get
                Return m_notchwidth
            End Get
            Set(value As String)
                m_notchwidth = value
            End Set
        End Property

        Public Property varwidth() As Boolean
            Get
                Return m_varwidth
            End Get
            Set(value As Boolean)
                m_varwidth = value
            End Set
        End Property

        ''' <summary>
        ''' The property name is lower-case, but it is backed by the field m_Coef.
        ''' </summary>
        Public Property coef() As String
            Get
                Return m_Coef
            End Get
            Set(value As String)
                m_Coef = value
            End Set
        End Property

        Public Property outlier_alpha() As String
            Get
                Return m_outlier_alpha
            End Get
            Set(value As String)
                m_outlier_alpha = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the call in the shared order of data, aes(), fixed aesthetics and position, then
        ''' stat, then the outlier arguments, notch, notchwidth, varwidth, coef and the common
        ''' flags. With defaults and no data or aesthetics, the tail after the position text is
        ''' "stat="boxplot", notch=FALSE, notchwidth=0.5, varwidth=FALSE, coef=1.5, na.rm=FALSE,
        ''' inherit.aes=TRUE) + ".
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim Code As String = ""

                Code = Code & "geom_boxplot("
                If aes.Data <> "" Then Code = Code & "data=" & aes.DataFinal & ", "

                Dim aes_str As String = aes.GetAESProperties
                If aes_str <> "" Then
                    Code = Code & "aes(" & aes_str
                    If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                    Code = Code & "), "
                End If

                Dim nonaes_str As String = aes.GetNonAESProperties
                If nonaes_str <> "" Then Code = Code & nonaes_str

                Code = Code & position.RCode

                If stat <> "" Then Code = Code & "stat=""" & stat & """, "

                ' outlier.alpha is emitted before the other outlier arguments, unlike the field
                ' order. Because every argument is named, the order has no effect on the R call.
                If outlier_alpha <> "" Then Code = Code & "outlier.alpha=" & outlier_alpha & ", "

                If outlier_colour <> "" Then Code = Code & "outlier.colour=" & outlier_colour & ", "

                If outlier_fill <> "" Then Code = Code & "outlier.fill=" & outlier_fill & ", "

                If outlier_shape <> "" Then Code = Code & "outlier.shape=" & outlier_shape & ", "

                If outlier_size <> "" Then Code = Code & "outlier.size=" & outlier_size & ", "

                If outlier_stroke <> "" Then Code = Code & "outlier.stroke=" & outlier_stroke & ", "

                ' Both notch and varwidth are Booleans, so each always appears as TRUE or FALSE in
                ' the call.
                If notch = True Then Code = Code & "notch=TRUE, " Else Code = Code & "notch=FALSE, "

                If notchwidth <> "" Then Code = Code & "notchwidth=" & notchwidth & ", "

                If varwidth = True Then Code = Code & "varwidth=TRUE, " Else Code = Code & "varwidth=FALSE, "

                If coef <> "" Then Code = Code & "coef=" & coef & ", "

                If na_rm = True Then Code = Code & "na.rm=TRUE, " Else Code = Code & "na.rm=FALSE, "

                If show_legend <> "" Then Code = Code & "show.legend=" & show_legend & ", "

                If inherit_aes = True Then Code = Code & "inherit.aes=TRUE, " Else Code = Code & "inherit.aes=FALSE, "

                If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                Code = Code & ") + " & vbNewLine
                Return Code
            End Get

        End Property

    End Class

    ''' <summary>
    ''' Settings for a contour layer. It defaults to identity position, stat "contour", lineend
    ''' "butt", linejoin "round" and linemitre 1.
    ''' </summary>
    <Serializable()> Public Class geom_contour

        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_stat As String = "contour"
        Private m_lineend As String = "butt"
        Private m_linejoin As String = "round"
        ''' <summary>
        ''' The integer 1 is implicitly converted to the String "1", so RCode writes linemitre=1.
        ''' </summary>
        Private m_linemitre As String = 1
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' Stores the owning Plot and creates the layer's geom_aes, passing the layer itself.
        ''' </summary>
        Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("contour", Me)
        End Sub

        ReadOnly Property Text As String
            Get
                Return "geom_contour"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_contour.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Display contours of a 3d surface in 2d"
            End Get
        End Property

        Public Property aes() As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' The stored value must be bare text such as butt or round, because RCode wraps it in
        ''' double quotes.
        ''' </summary>
        Public Property lineend() As String
            Get
                Return m_lineend
            End Get
            Set(value As String)
                m_lineend = value
            End Set
        End Property

        Public Property linejoin() As String
            Get
                Return m_linejoin
            End Get
            Set(value As String)
                m_linejoin = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike lineend and linejoin, this value is written unquoted, so it must be numeric R
        ''' text.
        ''' </summary>
        Public Property linemitre() As String
            Get
                Return m_linemitre
            End Get
            Set(value As String)
                m_linemitre = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same assembly steps as the other layers, adding lineend and linejoin as quoted
        ''' strings and linemitre as a raw value. With defaults, the tail after the position text is
        ''' "stat="contour", lineend="butt", linejoin="round", linemitre=1, na.rm=FALSE,
        ''' inherit.aes=TRUE) + ".
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim Code As String = ""

                Code = Code & "geom_contour("
                If aes.Data <> "" Then Code = Code & "data=" & aes.DataFinal & ", "

                Dim aes_str As String = aes.GetAESProperties
                If aes_str <> "" Then
                    Code = Code & "aes(" & aes_str
                    If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                    Code = Code & "), "
                End If

                Dim nonaes_str As String = aes.GetNonAESProperties
                If nonaes_str <> "" Then Code = Code & nonaes_str

                Code = Code & position.RCode

                If stat <> "" Then Code = Code & "stat=""" & stat & """, "

                ' The quotes come from the code, so a value that already contains double quotes
                ' would produce doubled quotes in the R text.
                If lineend <> "" Then Code = Code & "lineend=""" & lineend & """, "

                If linejoin <> "" Then Code = Code & "linejoin=""" & linejoin & """, "

                If linemitre <> "" Then Code = Code & "linemitre=" & linemitre & ", "

                If na_rm = True Then Code = Code & "na.rm=TRUE, " Else Code = Code & "na.rm=FALSE, "

                If show_legend <> "" Then Code = Code & "show.legend=" & show_legend & ", "

                If inherit_aes = True Then Code = Code & "inherit.aes=TRUE, " Else Code = Code & "inherit.aes=FALSE, "

                If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                Code = Code & ") + " & vbNewLine
                Return Code
            End Get

        End Property

    End Class

    ''' <summary>
    ''' Settings for a layer that counts observations at each location. It carries only stat "sum",
    ''' identity position and the common flags.
    ''' </summary>
    <Serializable()> Public Class geom_count

        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_stat As String = "sum"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' Stores the owning Plot and attaches a geom_aes created for this layer.
        ''' </summary>
        Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("count", Me)
        End Sub

        ReadOnly Property Text As String
            Get
                Return "geom_count"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_count.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Count the number of observations at each location"
            End Get
        End Property

        Public Property aes() As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Has the fewest optional parts of the layers here. With defaults and no data or
        ''' aesthetics, it yields "geom_count(" then the position text then "stat="sum",
        ''' na.rm=FALSE, inherit.aes=TRUE) + " and a newline.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim Code As String = ""

                Code = Code & "geom_count("
                If aes.Data <> "" Then Code = Code & "data=" & aes.DataFinal & ", "

                Dim aes_str As String = aes.GetAESProperties
                If aes_str <> "" Then
                    Code = Code & "aes(" & aes_str
                    If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                    Code = Code & "), "
                End If

                Dim nonaes_str As String = aes.GetNonAESProperties
                If nonaes_str <> "" Then Code = Code & nonaes_str

                Code = Code & position.RCode

                ' An empty stat leaves the argument out entirely rather than writing stat="".
                If stat <> "" Then Code = Code & "stat=""" & stat & """, "

                If na_rm = True Then Code = Code & "na.rm=TRUE, " Else Code = Code & "na.rm=FALSE, "

                If show_legend <> "" Then Code = Code & "show.legend=" & show_legend & ", "

                If inherit_aes = True Then Code = Code & "inherit.aes=TRUE, " Else Code = Code & "inherit.aes=FALSE, "

                If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                Code = Code & ") + " & vbNewLine
                Return Code
            End Get

        End Property

    End Class

    ''' <summary>
    ''' Settings for a crossbar layer. It defaults to identity position, stat "identity", no width
    ''' and fatten 2.5.
    ''' </summary>
    <Serializable()> Public Class geom_crossbar

        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_stat As String = "identity"
        ''' <summary>
        ''' Empty by default, so width is omitted unless the user sets one.
        ''' </summary>
        Private m_width As String = ""
        ''' <summary>
        ''' Stored as text and emitted unquoted as fatten=2.5.
        ''' </summary>
        Private m_fatten As String = "2.5"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' Stores the owning Plot and attaches a geom_aes created for this layer.
        ''' </summary>
        Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("crossbar", Me)
        End Sub

        ReadOnly Property Text As String
            Get
                Return "geom_crossbar"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_crossbar.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Hollow bar with middle indicated by horizontal line"
            End Get
        End Property

        Public Property aes() As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        Public Property width() As String
            Get
                Return m_width
            End Get
            Set(value As String)
                m_width = value
            End Set
        End Property

        Public Property fatten() As String
            Get
                Return m_fatten
            End Get
            Set(value As String)
                m_fatten = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Assembles the call like the other layers, inserting width and fatten after stat. With
        ''' defaults, the tail after the position text is "stat="identity", fatten=2.5, na.rm=FALSE,
        ''' inherit.aes=TRUE) + ".
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim Code As String = ""

                Code = Code & "geom_crossbar("
                If aes.Data <> "" Then Code = Code & "data=" & aes.DataFinal & ", "

                Dim aes_str As String = aes.GetAESProperties
                If aes_str <> "" Then
                    Code = Code & "aes(" & aes_str
                    If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                    Code = Code & "), "
                End If

                Dim nonaes_str As String = aes.GetNonAESProperties
                If nonaes_str <> "" Then Code = Code & nonaes_str

                Code = Code & position.RCode

                If stat <> "" Then Code = Code & "stat=""" & stat & """, "

                ' Skipped while empty; otherwise written unquoted as width=<value>.
                If width <> "" Then Code = Code & "width=" & width & ", "

                If fatten <> "" Then Code = Code & "fatten=" & fatten & ", "

                If na_rm = True Then Code = Code & "na.rm=TRUE, " Else Code = Code & "na.rm=FALSE, "

                If show_legend <> "" Then Code = Code & "show.legend=" & show_legend & ", "

                If inherit_aes = True Then Code = Code & "inherit.aes=TRUE, " Else Code = Code & "inherit.aes=FALSE, "

                If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                Code = Code & ") + " & vbNewLine
                Return Code
            End Get

        End Property

    End Class

    ''' <summary>
    ''' Settings for a curved segment layer. It defaults to curvature 0.5, angle 90, ncp 5, arrow
    ''' "NULL" and lineend "butt".
    ''' </summary>
    <Serializable()> Public Class geom_curve

        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_curvature As String = "0.5"
        Private m_angle As String = "90"
        Private m_ncp As String = "5"
        ''' <summary>
        ''' The text "NULL" is non-empty, so RCode writes arrow=NULL by default. To draw an arrow,
        ''' set this to an R expression; to omit the argument, set it to an empty string.
        ''' </summary>
        Private m_arrow As String = "NULL"
        Private m_lineend As String = "butt"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' Stores the owning Plot and attaches a geom_aes created for this layer.
        ''' </summary>
        Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("curve", Me)
        End Sub

        ReadOnly Property Text As String
            Get
                Return "geom_curve"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_curve.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Single curved line segments"
            End Get
        End Property

        Public Property aes() As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Written unquoted as curvature=&lt;value&gt;. angle and ncp below follow the same
        ''' raw-text rule.
        ''' </summary>
        Public Property curvature() As String
            Get
                Return m_curvature
            End Get
            Set(value As String)
                m_curvature = value
            End Set
        End Property

        Public Property angle() As String
            Get
                Return m_angle
            End Get
            Set(value As String)
                m_angle = value
            End Set
        End Property

        Public Property ncp() As String
            Get
                Return m_ncp
            End Get
            Set(value As String)
                m_ncp = value
            End Set
        End Property

        Public Property arrow() As String
            Get
                Return m_arrow
            End Get
            Set(value As String)
                m_arrow = value
            End Set
        End Property

        ''' <summary>
        ''' Bare text only, because RCode adds the surrounding double quotes.
        ''' </summary>
        Public Property lineend() As String
            Get
                Return m_lineend
            End Get
            Set(value As String)
                m_lineend = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Adds the curve-specific arguments in the order curvature, angle, ncp, arrow and lineend
        ''' after stat. With defaults, the tail after the position text is "stat="identity",
        ''' curvature=0.5, angle=90, ncp=5, arrow=NULL, lineend="butt", na.rm=FALSE,
        ''' inherit.aes=TRUE) + ".
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim Code As String = ""

                Code = Code & "geom_curve("
                If aes.Data <> "" Then Code = Code & "data=" & aes.DataFinal & ", "

                Dim aes_str As String = aes.GetAESProperties
                If aes_str <> "" Then
                    Code = Code & "aes(" & aes_str
                    If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                    Code = Code & "), "
                End If

                Dim nonaes_str As String = aes.GetNonAESProperties
                If nonaes_str <> "" Then Code = Code & nonaes_str

                Code = Code & position.RCode

                If stat <> "" Then Code = Code & "stat=""" & stat & """, "

                If curvature <> "" Then Code = Code & "curvature=" & curvature & ", "

                If angle <> "" Then Code = Code & "angle=" & angle & ", "

                If ncp <> "" Then Code = Code & "ncp=" & ncp & ", "

                ' The arrow value is passed through as raw R code, so it can be a call expression
                ' as well as NULL.
                If arrow <> "" Then Code = Code & "arrow=" & arrow & ", "

                If lineend <> "" Then Code = Code & "lineend=""" & lineend & """, "

                If na_rm = True Then Code = Code & "na.rm=TRUE, " Else Code = Code & "na.rm=FALSE, "

                If show_legend <> "" Then Code = Code & "show.legend=" & show_legend & ", "

                If inherit_aes = True Then Code = Code & "inherit.aes=TRUE, " Else Code = Code & "inherit.aes=FALSE, "

                If Code.EndsWith(", ") Then Code = Code.Substring(0, Code.Length - 2)
                Code = Code & ") + " & vbNewLine
                Return Code
            End Get

        End Property

    End Class

    <Serializable()> Partial Public Class geom_segment

        ''' <summary>
        ''' The owning Plot, set by the constructor below and serialized along with the layer.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_stat As String = "identity"
        ''' <summary>
        ''' Starts as the literal text "NULL" rather than an empty string, matching the curve
        ''' layer's default.
        ''' </summary>
        Private m_arrow As String = "NULL"
        ''' <summary>
        ''' Defaults to butt, the same default lineend as the curve and contour layers.
        ''' </summary>
        Private m_lineend As String = "butt"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' Stores the owning Plot and creates the layer's geom_aes, passing the layer itself so the
        ''' aesthetics object is tied to this segment layer.
        ''' </summary>
        Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("segment", Me)
        End Sub

    End Class


End Class
