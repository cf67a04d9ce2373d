' Models several ggplot2 extension stat layers as nested classes of DataClass: ggpubr's
' stat_compare_means, stat_cor, stat_mean and stat_stars, ggalt's stat_xspline, and stat_bkde
' settings. Every setting is held as a plain string or Boolean. Each constructor picks a default
' geom through stat_geom, marks which axes that geom applies to, and lists the computed variables
' the stat exposes. Each RCode getter reads the settings and the geom's aes and non-aes text, then
' builds one R call that ends in " + " and CR LF, so the calls from several layers can be joined
' into one ggplot expression. String options are pasted into R verbatim and only when non-empty,
' while Boolean options are always written out as TRUE or FALSE.
Imports System.Xml.Serialization

Partial Public Class DataClass

#Region "stats"

#Region "stat_compare_means"
        Partial Public Class stat_compare_means

            ''' <summary>
            ''' Builds the ggpubr::stat_compare_means call in a fixed argument order: data,
            ''' aes(...), the geom's extra text, geom=, position, the test options (method, paired,
            ''' ref.group, comparisons, hide.ns), label placement, then na.rm, show.legend and
            ''' inherit.aes. Each piece is appended with a trailing ", " so the pieces can be added
            ''' or dropped independently, and only the final separator is trimmed before the call is
            ''' closed.
            ''' </summary>
            ReadOnly Property RCode As String
                Get
                    Dim mysyntax As String = ""

                    mysyntax &= "ggpubr::stat_compare_means("

                    'data
                    If Data <> "" Then
                        ' DataFinal wraps the data name in subset(...) when a filter is set. When
                        ' Data itself is empty, nothing is written, so a filter on its own is
                        ' silently dropped.
                        mysyntax &= "data=" & DataFinal & ", "
                    End If

                    'aes
                    If x <> "" Or y <> "" Or (m_geom.GetAESProperties() <> "") Then
                        ' An aes() block is only opened when x, y or the geom's aes text is
                        ' non-empty. GetAESProperties is called again for each test rather than
                        ' stored, so it runs up to three times per call and must give the same
                        ' text each time.
                        Dim myaes As String = "aes("

                        If x <> "" Then
                            myaes &= "x=" & x & ", "
                        End If

                        If y <> "" Then
                            myaes &= "y=" & y & ", "
                        End If

                        If m_geom.GetAESProperties() <> "" Then
                            myaes &= m_geom.GetAESProperties()
                        End If
                        ' Removes the separator left by the last mapping. Example: x "wt", y empty
                        ' and no geom aes text give "aes(x=wt, ", which becomes "aes(x=wt" and
                        ' then "aes(x=wt), ".
                        If myaes.EndsWith(", ") = True Then
                            myaes = myaes.Substring(0, myaes.Length - 2)
                        End If

                        myaes &= "), "
                        mysyntax &= myaes
                    End If

                    ' The geom's non-aes text is appended with no separator added here, so geom=
                    ' is joined directly onto whatever that text ends with.
                    If m_geom.GetNonAESProperties() <> "" Then
                        mysyntax &= m_geom.GetNonAESProperties()
                    End If

                    'the name param
                    mysyntax &= "geom=""" & m_geom.Name & """, "

                    ' position.RCode is also appended as-is with no separator of its own, so the
                    ' next argument follows its text directly.
                    mysyntax &= position.RCode

                    ' method, ref_group, comparisons, label_sep, label and the placement options
                    ' are written raw, so each must already be valid R. A text value such as a
                    ' test name therefore needs its quotes included in the stored string.
                    If method <> "" Then
                        mysyntax &= "method=" & method & ", "
                    End If

                    ' The Boolean options paired, hide_ns, na_rm and inherit_aes are always
                    ' written. The string options are left out when empty, so the R function's own
                    ' defaults apply to them.
                    If paired = True Then
                        mysyntax &= "paired=TRUE, "
                    Else
                        mysyntax &= "paired=FALSE, "
                    End If

                    If ref_group <> "" Then
                        mysyntax &= "ref.group=" & ref_group & ", "
                    End If

                    If comparisons <> "" Then
                        mysyntax &= "comparisons=" & comparisons & ", "
                    End If

                    If hide_ns = True Then
                        mysyntax &= "hide.ns=TRUE, "
                    Else
                        mysyntax &= "hide.ns=FALSE, "
                    End If

                    If label_sep <> "" Then
                        mysyntax &= "label.sep=" & label_sep & ", "
                    End If

                    If label <> "" Then
                        mysyntax &= "label=" & label & ", "
                    End If

                    If label_x_npc <> "" Then
                        mysyntax &= "label.x.npc=" & label_x_npc & ", "
                    End If

                    If label_y_npc <> "" Then
                        mysyntax &= "label.y.npc=" & label_y_npc & ", "
                    End If

                    If label_x <> "" Then
                        mysyntax &= "label.x=" & label_x & ", "
                    End If

                    If label_y <> "" Then
                        mysyntax &= "label.y=" & label_y & ", "
                    End If

                    If na_rm = True Then
                        mysyntax &= "na.rm=TRUE, "
                    Else
                        mysyntax &= "na.rm=FALSE, "
                    End If

                    If show_legend <> "" Then
                        mysyntax &= "show.legend=" & show_legend & ", "
                    End If

                    If inherit_aes = True Then
                        mysyntax &= "inherit.aes=TRUE, "
                    Else
                        mysyntax &= "inherit.aes=FALSE, "
                    End If

                    'Remove extra , 
                    If mysyntax.EndsWith(", ") = True Then
                        ' inherit.aes is always the last argument and always ends in ", ", so this
                        ' trim runs on every call and removes exactly those two characters.
                        mysyntax = mysyntax.Substring(0, mysyntax.Length - 2)
                    End If

                    ' Closes the call and appends " + " and CR LF. The returned line therefore
                    ' expects another ggplot term after it.
                    mysyntax &= ") + " & vbCrLf
                    Return mysyntax
                End Get
            End Property
        End Class
#End Region

#Region "stat_cor"
        ''' <summary>
        ''' Holds the settings for ggpubr::stat_cor, which adds correlation coefficients and
        ''' p-values to a scatter plot. RCode turns these settings into one call string. Text,
        ''' ToolTip, Image, DataFinal and RCode are read-only and are computed on each read rather
        ''' than stored.
        ''' </summary>
        <System.Serializable()> Public Class stat_cor
            ''' <summary>
            ''' Public reference to the owning plot. The constructor leaves it Nothing.
            ''' </summary>
            Public parent As DataClass.Plot
            ''' <summary>
            ''' Field initializers, including the ComputedVariables list and the identity position,
            ''' run before this body, so the list already exists when names are added. The text geom
            ''' is chosen and marked as applying to x and y but not z.
            ''' </summary>
            Public Sub New()
                m_geom = New stat_geom("text")
                m_geom.is_X_Applied = True
                m_geom.is_Y_Applied = True
                m_geom.is_Z_applied = False

                ' These are the double-dot computed variable names of the stat, such as the
                ' estimate and p-value. They are only kept in this list; RCode never writes them
                ' into the call.
                ComputedVariables.Add("..estimate..")
                ComputedVariables.Add("..p.value..")
                ComputedVariables.Add("..method..")
                ComputedVariables.Add("..label..")
            End Sub
            ''' <summary>
            ''' Display name for the layer, the same as the R function name that RCode writes.
            ''' </summary>
            Public ReadOnly Property Text As String
                Get
                    Return "stat_cor"
                End Get
            End Property
            Public ReadOnly Property Image As String
                Get
                    ' WPF pack URI to an image resource in the Norvetix assembly. Every stat layer
                    ' in this file returns the same icon.
                    Return "/Norvetix;component/Images/stat_function.png"
                End Get
            End Property
            Private m_IsEnabled As Boolean = True
            ''' <summary>
            ''' A flag stored with the layer. RCode does not read it, so the generated call is the
            ''' same whether or not the layer is enabled.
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
                    Return "Add Correlation Coefficients With P-Values To A Scatter Plot"
                End Get
            End Property
            ''' <summary>
            ''' An R logical expression that becomes the second argument of subset() in DataFinal.
            ''' Empty means no filtering.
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
            ''' <summary>
            ''' Name of an R data frame for this layer only. When it is empty, no data= argument is
            ''' written and ggplot2 uses the plot's own data.
            ''' </summary>
            Public Property Data() As String
                Get
                    Return m_Data
                End Get
                Set(ByVal Value As String)
                    m_Data = Value
                End Set
            End Property

            ''' <summary>
            ''' Example: Data "df" and DataFilter "cyl == 4" give "subset(df, cyl == 4)". Each CR LF
            ''' pair in the filter becomes a space, so a multi-line filter stays on one line of R; a
            ''' lone LF is left unchanged.
            ''' </summary>
            Public ReadOnly Property DataFinal() As String
                Get
                    Dim str As String
                    If DataFilter = "" Then
                        str = m_Data
                    Else
                        str = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                    End If
                    Return str
                End Get
            End Property

            ''' <summary>
            ''' The geom settings that RCode reads: Name becomes the geom= value, and its aes and
            ''' non-aes text are merged into the call. RCode uses this field without a check, so
            ''' setting it to Nothing makes RCode throw.
            ''' </summary>
            Public m_geom As stat_geom
            Private m_x As String = ""
            ''' <summary>
            ''' Raw R expression for the x mapping, usually a column name. It is written into aes()
            ''' only when non-empty.
            ''' </summary>
            Public Property x() As String
                Get
                    Return m_x
                End Get
                Set(ByVal Value As String)
                    m_x = Value
                End Set
            End Property

            Private m_y As String = ""
            Public Property y() As String
                Get
                    Return m_y
                End Get
                Set(ByVal Value As String)
                    m_y = Value
                End Set
            End Property

            ''' <summary>
            ''' The default position adjustment. Its RCode text is inserted into the call unchanged,
            ''' right after geom=.
            ''' </summary>
            Private m_position As New ggPosition("identity")
            Public Property position() As ggPosition
                Get
                    Return m_position
                End Get
                Set(ByVal Value As ggPosition)
                    m_position = Value
                End Set
            End Property

            Private m_method As String = ""
            ''' <summary>
            ''' The correlation method as raw R text, so a method name needs its own quotes. When
            ''' empty, the argument is left out and R's default applies.
            ''' </summary>
            Public Property method() As String
                Get
                    Return m_method
                End Get
                Set(ByVal Value As String)
                    m_method = Value
                End Set
            End Property
            Private m_label_sep As String = ""
            ''' <summary>
            ''' label_sep and the four label position strings are independent: each one is written
            ''' only when it is non-empty, and setting one does not affect the others.
            ''' </summary>
            Public Property label_sep() As String
                Get
                    Return m_label_sep
                End Get
                Set(ByVal Value As String)
                    m_label_sep = Value
                End Set
            End Property
            Private m_label_x_npc As String = ""
            Public Property label_x_npc() As String
                Get
                    Return m_label_x_npc
                End Get
                Set(ByVal Value As String)
                    m_label_x_npc = Value
                End Set
            End Property
            Private m_label_y_npc As String = ""
            Public Property label_y_npc() As String
                Get
                    Return m_label_y_npc
                End Get
                Set(ByVal Value As String)
                    m_label_y_npc = Value
                End Set
            End Property
            Private m_label_x As String = ""
            Public Property label_x() As String
                Get
                    Return m_label_x
                End Get
                Set(ByVal Value As String)
                    m_label_x = Value
                End Set
            End Property
            Private m_label_y As String = ""
            Public Property label_y() As String
                Get
                    Return m_label_y
                End Get
                Set(ByVal Value As String)
                    m_label_y = Value
                End Set
            End Property


            Private m_na_rm As Boolean = False
            ''' <summary>
            ''' Always written out, as na.rm=FALSE unless it is set.
            ''' </summary>
            Public Property na_rm() As Boolean
                Get
                    Return m_na_rm
                End Get
                Set(ByVal Value As Boolean)
                    m_na_rm = Value
                End Set
            End Property

            Private m_show_legend As String = ""
            ''' <summary>
            ''' Held as text rather than Boolean so it can be left empty to omit the argument, or
            ''' can hold any R value such as NA.
            ''' </summary>
            Public Property show_legend() As String
                Get
                    Return m_show_legend
                End Get
                Set(ByVal Value As String)
                    m_show_legend = Value
                End Set
            End Property

            Private m_inherit_aes As Boolean = True
            ''' <summary>
            ''' Defaults to True, so inherit.aes=TRUE is written and the layer picks up the plot's
            ''' mappings unless this is cleared.
            ''' </summary>
            Public Property inherit_aes() As Boolean
                Get
                    Return m_inherit_aes
                End Get
                Set(ByVal Value As Boolean)
                    m_inherit_aes = Value
                End Set
            End Property
            ''' <summary>
            ''' A public, mutable list filled once by the constructor. Duplicates are not checked,
            ''' so adding a name again leaves two entries.
            ''' </summary>
            Public ComputedVariables As New List(Of String)
            ''' <summary>
            ''' Example: Data "df", no filter, x "wt", y "mpg", empty geom property text and
            ''' position text P give ggpubr::stat_cor(data=df, aes(x=wt, y=mpg), geom="N",
            ''' Pna.rm=FALSE, inherit.aes=TRUE) + and CR LF. Here N is the geom's Name, P is joined
            ''' directly onto na.rm, and method and the labels are left out because they are empty.
            ''' </summary>
            ReadOnly Property RCode() As String
                Get


                    Dim mysyntax As String = ""

                    ' The ggpubr:: prefix calls the function without ggpubr having to be attached
                    ' with library(), but the package must still be installed in R.
                    mysyntax &= "ggpubr::stat_cor("

                    'data
                    If Data <> "" Then
                        mysyntax &= "data=" & DataFinal & ", "
                    End If

                    'aes
                    If x <> "" Or y <> "" Or (m_geom.GetAESProperties() <> "") Then
                        Dim myaes As String = "aes("

                        If x <> "" Then
                            myaes &= "x=" & x & ", "
                        End If

                        If y <> "" Then
                            myaes &= "y=" & y & ", "
                        End If

                        If m_geom.GetAESProperties() <> "" Then
                            myaes &= m_geom.GetAESProperties()
                        End If
                        If myaes.EndsWith(", ") = True Then
                            myaes = myaes.Substring(0, myaes.Length - 2)
                        End If

                        myaes &= "), "
                        mysyntax &= myaes
                    End If

                    If m_geom.GetNonAESProperties() <> "" Then
                        mysyntax &= m_geom.GetNonAESProperties()
                    End If

                    'the name param
                    mysyntax &= "geom=""" & m_geom.Name & """, "

                    mysyntax &= position.RCode

                    If method <> "" Then
                        mysyntax &= "method=" & method & ", "
                    End If

                    If label_sep <> "" Then
                        mysyntax &= "label.sep=" & label_sep & ", "
                    End If

                    If label_x_npc <> "" Then
                        mysyntax &= "label.x.npc=" & label_x_npc & ", "
                    End If

                    If label_y_npc <> "" Then
                        mysyntax &= "label.y.npc=" & label_y_npc & ", "
                    End If

                    If label_x <> "" Then
                        mysyntax &= "label.x=" & label_x & ", "
                    End If

                    If label_y <> "" Then
                        mysyntax &= "label.y=" & label_y & ", "
                    End If

                    If na_rm = True Then
                        mysyntax &= "na.rm=TRUE, "
                    Else
                        mysyntax &= "na.rm=FALSE, "
                    End If

                    If show_legend <> "" Then
                        mysyntax &= "show.legend=" & show_legend & ", "
                    End If

                    If inherit_aes = True Then
                        mysyntax &= "inherit.aes=TRUE, "
                    Else
                        mysyntax &= "inherit.aes=FALSE, "
                    End If

                    'Remove extra , 
                    If mysyntax.EndsWith(", ") = True Then
                        mysyntax = mysyntax.Substring(0, mysyntax.Length - 2)
                    End If

                    mysyntax &= ") + " & vbCrLf
                    ' Returned as a string, so the caller joins it with the other layers' text.
                    Return mysyntax
                End Get
            End Property


        End Class
#End Region

#Region "stat_mean"
        ''' <summary>
        ''' Holds the settings for ggpubr::stat_mean, which draws a point at each group's mean. It
        ''' has only data, x, y, position and the three common flags, so its RCode writes no test or
        ''' label options.
        ''' </summary>
        <System.Serializable()> Public Class stat_mean
            Public parent As DataClass.Plot
            ''' <summary>
            ''' Uses the point geom, applied to x and y but not z, with identity as the position
            ''' default.
            ''' </summary>
            Public Sub New()
                m_geom = New stat_geom("point")
                m_geom.is_X_Applied = True
                m_geom.is_Y_Applied = True
                m_geom.is_Z_applied = False

                ' These names refer to the x and y values the stat computes for each group.
                ComputedVariables.Add("..x..")
                ComputedVariables.Add("..y..")
            End Sub
            Public ReadOnly Property Text As String
                Get
                    Return "stat_mean"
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
                    Return "Draw Group Mean Points"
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
            Public Property Data() As String
                Get
                    Return m_Data
                End Get
                Set(ByVal Value As String)
                    m_Data = Value
                End Set
            End Property

            Public ReadOnly Property DataFinal() As String
                Get
                    Dim str As String
                    If DataFilter = "" Then
                        str = m_Data
                    Else
                        str = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                    End If
                    Return str
                End Get
            End Property

            Public m_geom As stat_geom
            Private m_x As String = ""
            Public Property x() As String
                Get
                    Return m_x
                End Get
                Set(ByVal Value As String)
                    m_x = Value
                End Set
            End Property

            Private m_y As String = ""
            Public Property y() As String
                Get
                    Return m_y
                End Get
                Set(ByVal Value As String)
                    m_y = Value
                End Set
            End Property

            Private m_position As New ggPosition("identity")
            Public Property position() As ggPosition
                Get
                    Return m_position
                End Get
                Set(ByVal Value As ggPosition)
                    m_position = Value
                End Set
            End Property
            Private m_na_rm As Boolean = False
            Public Property na_rm() As Boolean
                Get
                    Return m_na_rm
                End Get
                Set(ByVal Value As Boolean)
                    m_na_rm = Value
                End Set
            End Property

            Private m_show_legend As String = ""
            Public Property show_legend() As String
                Get
                    Return m_show_legend
                End Get
                Set(ByVal Value As String)
                    m_show_legend = Value
                End Set
            End Property

            Private m_inherit_aes As Boolean = True
            Public Property inherit_aes() As Boolean
                Get
                    Return m_inherit_aes
                End Get
                Set(ByVal Value As Boolean)
                    m_inherit_aes = Value
                End Set
            End Property
            Public ComputedVariables As New List(Of String)
            ''' <summary>
            ''' Example with only Data "df" set and empty geom and position text: no aes() block is
            ''' opened because x, y and the geom aes text are all empty. The result is
            ''' ggpubr::stat_mean(data=df, geom="N", na.rm=FALSE, inherit.aes=TRUE) + and CR LF,
            ''' where N is the geom's Name.
            ''' </summary>
            ReadOnly Property RCode() As String
                Get


                    Dim mysyntax As String = ""

                    mysyntax &= "ggpubr::stat_mean("

                    'data
                    If Data <> "" Then
                        mysyntax &= "data=" & DataFinal & ", "
                    End If

                    'aes
                    If x <> "" Or y <> "" Or (m_geom.GetAESProperties() <> "") Then
                        Dim myaes As String = "aes("

                        If x <> "" Then
                            myaes &= "x=" & x & ", "
                        End If

                        If y <> "" Then
                            myaes &= "y=" & y & ", "
                        End If

                        If m_geom.GetAESProperties() <> "" Then
                            myaes &= m_geom.GetAESProperties()
                        End If
                        If myaes.EndsWith(", ") = True Then
                            myaes = myaes.Substring(0, myaes.Length - 2)
                        End If

                        myaes &= "), "
                        mysyntax &= myaes
                    End If

                    If m_geom.GetNonAESProperties() <> "" Then
                        mysyntax &= m_geom.GetNonAESProperties()
                    End If

                    'the name param
                    mysyntax &= "geom=""" & m_geom.Name & """, "

                    mysyntax &= position.RCode

                    ' na.rm comes straight after the position text here, because this layer has no
                    ' options of its own between them.
                    If na_rm = True Then
                        mysyntax &= "na.rm=TRUE, "
                    Else
                        mysyntax &= "na.rm=FALSE, "
                    End If

                    If show_legend <> "" Then
                        mysyntax &= "show.legend=" & show_legend & ", "
                    End If

                    If inherit_aes = True Then
                        mysyntax &= "inherit.aes=TRUE, "
                    Else
                        mysyntax &= "inherit.aes=FALSE, "
                    End If

                    'Remove extra , 
                    If mysyntax.EndsWith(", ") = True Then
                        mysyntax = mysyntax.Substring(0, mysyntax.Length - 2)
                    End If

                    mysyntax &= ") + " & vbCrLf
                    Return mysyntax
                End Get
            End Property


        End Class
#End Region

#Region "stat_stars"
        ''' <summary>
        ''' Holds the settings for ggpubr::stat_stars, which draws a segment from each group's
        ''' centroid to each of its points. It has the same options as stat_mean but uses the
        ''' segment geom.
        ''' </summary>
        <System.Serializable()> Public Class stat_stars
            Public parent As DataClass.Plot
            Public Sub New()
                m_geom = New stat_geom("segment")
                m_geom.is_X_Applied = True
                m_geom.is_Y_Applied = True
                m_geom.is_Z_applied = False

                ' ..xend.. and ..yend.. are the segment end coordinates, exposed alongside ..x..
                ' and ..y...
                ComputedVariables.Add("..x..")
                ComputedVariables.Add("..y..")
                ComputedVariables.Add("..xend..")
                ComputedVariables.Add("..yend..")
            End Sub
            Public ReadOnly Property Text As String
                Get
                    Return "stat_stars"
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
                    Return "Create a star plot by drawing segments from group centroid to each points."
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
            Public Property Data() As String
                Get
                    Return m_Data
                End Get
                Set(ByVal Value As String)
                    m_Data = Value
                End Set
            End Property

            ''' <summary>
            ''' If DataFilter is set but Data is empty, this returns "subset(, filter)". RCode never
            ''' writes that text, because it checks Data before reading DataFinal.
            ''' </summary>
            Public ReadOnly Property DataFinal() As String
                Get
                    Dim str As String
                    If DataFilter = "" Then
                        str = m_Data
                    Else
                        str = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                    End If
                    Return str
                End Get
            End Property

            Public m_geom As stat_geom
            Private m_x As String = ""
            Public Property x() As String
                Get
                    Return m_x
                End Get
                Set(ByVal Value As String)
                    m_x = Value
                End Set
            End Property

            Private m_y As String = ""
            Public Property y() As String
                Get
                    Return m_y
                End Get
                Set(ByVal Value As String)
                    m_y = Value
                End Set
            End Property

            Private m_position As New ggPosition("identity")
            Public Property position() As ggPosition
                Get
                    Return m_position
                End Get
                Set(ByVal Value As ggPosition)
                    m_position = Value
                End Set
            End Property
            Private m_na_rm As Boolean = False
            Public Property na_rm() As Boolean
                Get
                    Return m_na_rm
                End Get
                Set(ByVal Value As Boolean)
                    m_na_rm = Value
                End Set
            End Property

            Private m_show_legend As String = ""
            Public Property show_legend() As String
                Get
                    Return m_show_legend
                End Get
                Set(ByVal Value As String)
                    m_show_legend = Value
                End Set
            End Property

            Private m_inherit_aes As Boolean = True
            Public Property inherit_aes() As Boolean
                Get
                    Return m_inherit_aes
                End Get
                Set(ByVal Value As Boolean)
                    m_inherit_aes = Value
                End Set
            End Property
            Public ComputedVariables As New List(Of String)
            ''' <summary>
            ''' Follows the same argument order as stat_mean: data, aes, the geom's extra text,
            ''' geom=, position, na.rm, show.legend, inherit.aes.
            ''' </summary>
            ReadOnly Property RCode() As String
                Get


                    Dim mysyntax As String = ""

                    mysyntax &= "ggpubr::stat_stars("

                    'data
                    If Data <> "" Then
                        mysyntax &= "data=" & DataFinal & ", "
                    End If

                    'aes
                    If x <> "" Or y <> "" Or (m_geom.GetAESProperties() <> "") Then
                        Dim myaes As String = "aes("

                        If x <> "" Then
                            myaes &= "x=" & x & ", "
                        End If

                        If y <> "" Then
                            myaes &= "y=" & y & ", "
                        End If

                        If m_geom.GetAESProperties() <> "" Then
                            myaes &= m_geom.GetAESProperties()
                        End If
                        If myaes.EndsWith(", ") = True Then
                            myaes = myaes.Substring(0, myaes.Length - 2)
                        End If

                        myaes &= "), "
                        mysyntax &= myaes
                    End If

                    If m_geom.GetNonAESProperties() <> "" Then
                        mysyntax &= m_geom.GetNonAESProperties()
                    End If

                    'the name param
                    mysyntax &= "geom=""" & m_geom.Name & """, "

                    mysyntax &= position.RCode

                    If na_rm = True Then
                        mysyntax &= "na.rm=TRUE, "
                    Else
                        mysyntax &= "na.rm=FALSE, "
                    End If

                    If show_legend <> "" Then
                        mysyntax &= "show.legend=" & show_legend & ", "
                    End If

                    If inherit_aes = True Then
                        mysyntax &= "inherit.aes=TRUE, "
                    Else
                        mysyntax &= "inherit.aes=FALSE, "
                    End If

                    'Remove extra , 
                    If mysyntax.EndsWith(", ") = True Then
                        mysyntax = mysyntax.Substring(0, mysyntax.Length - 2)
                    End If

                    ' The trim above always runs, because inherit.aes is written on every path and
                    ' ends with a separator.
                    mysyntax &= ") + " & vbCrLf
                    Return mysyntax
                End Get
            End Property


        End Class

#End Region

#Region "stat_xspline"
        ''' <summary>
        ''' Holds the settings for ggalt::stat_xspline, which joins observations with an X-spline
        ''' drawn by the line geom. Beyond the common options it adds spline_shape, open and
        ''' rep_ends.
        ''' </summary>
        <System.Serializable()> Public Class stat_xspline
            Public parent As DataClass.Plot
            Public Sub New()
                ' The line geom, applied to x and y but not z. ..x.. and ..y.. below name the
                ' points of the spline the stat computes.
                m_geom = New stat_geom("line")
                m_geom.is_X_Applied = True
                m_geom.is_Y_Applied = True
                m_geom.is_Z_applied = False

                ComputedVariables.Add("..x..")
                ComputedVariables.Add("..y..")
            End Sub
            Public ReadOnly Property Text As String
                Get
                    Return "stat_xspline"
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
                    Return "Connect control points/observations with an X-spline."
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
            Public Property Data() As String
                Get
                    Return m_Data
                End Get
                Set(ByVal Value As String)
                    m_Data = Value
                End Set
            End Property

            Public ReadOnly Property DataFinal() As String
                Get
                    Dim str As String
                    If DataFilter = "" Then
                        str = m_Data
                    Else
                        str = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                    End If
                    Return str
                End Get
            End Property

            Public m_geom As stat_geom
            Private m_x As String = ""
            Public Property x() As String
                Get
                    Return m_x
                End Get
                Set(ByVal Value As String)
                    m_x = Value
                End Set
            End Property

            Private m_y As String = ""
            Public Property y() As String
                Get
                    Return m_y
                End Get
                Set(ByVal Value As String)
                    m_y = Value
                End Set
            End Property

            Private m_position As New ggPosition("identity")
            Public Property position() As ggPosition
                Get
                    Return m_position
                End Get
                Set(ByVal Value As ggPosition)
                    m_position = Value
                End Set
            End Property

            ''' <summary>
            ''' Held as text so it can be pasted into R.
            ''' </summary>
            Private m_spline_shape As String = "-0.25"
            Public Property spline_shape() As String
                Get
                    Return m_spline_shape
                End Get
                Set(ByVal Value As String)
                    m_spline_shape = Value
                End Set
            End Property

            Private m_open As Boolean = True
            ''' <summary>
            ''' Always written as TRUE or FALSE; the default is TRUE.
            ''' </summary>
            Public Property open() As Boolean
                Get
                    Return m_open
                End Get
                Set(ByVal Value As Boolean)
                    m_open = Value
                End Set
            End Property

            Private m_rep_ends As Boolean = True
            ''' <summary>
            ''' Always written as TRUE or FALSE after open; the default is TRUE.
            ''' </summary>
            Public Property rep_ends() As Boolean
                Get
                    Return m_rep_ends
                End Get
                Set(ByVal Value As Boolean)
                    m_rep_ends = Value
                End Set
            End Property
            Private m_na_rm As Boolean = False
            Public Property na_rm() As Boolean
                Get
                    Return m_na_rm
                End Get
                Set(ByVal Value As Boolean)
                    m_na_rm = Value
                End Set
            End Property

            Private m_show_legend As String = ""
            Public Property show_legend() As String
                Get
                    Return m_show_legend
                End Get
                Set(ByVal Value As String)
                    m_show_legend = Value
                End Set
            End Property

            Private m_inherit_aes As Boolean = True
            Public Property inherit_aes() As Boolean
                Get
                    Return m_inherit_aes
                End Get
                Set(ByVal Value As Boolean)
                    m_inherit_aes = Value
                End Set
            End Property
            Public ComputedVariables As New List(Of String)
            ReadOnly Property RCode() As String
                Get


                    Dim mysyntax As String = ""

                    ' Unlike the other calls in this file, this one comes from the ggalt package,
                    ' which must be installed in R.
                    mysyntax &= "ggalt::stat_xspline("

                    'data
                    If Data <> "" Then
                        mysyntax &= "data=" & DataFinal & ", "
                    End If

                    'aes
                    If x <> "" Or y <> "" Or (m_geom.GetAESProperties() <> "") Then
                        Dim myaes As String = "aes("

                        If x <> "" Then
                            myaes &= "x=" & x & ", "
                        End If

                        If y <> "" Then
                            myaes &= "y=" & y & ", "
                        End If

                        If m_geom.GetAESProperties() <> "" Then
                            myaes &= m_geom.GetAESProperties()
                        End If
                        If myaes.EndsWith(", ") = True Then
                            myaes = myaes.Substring(0, myaes.Length - 2)
                        End If

                        myaes &= "), "
                        mysyntax &= myaes
                    End If

                    If m_geom.GetNonAESProperties() <> "" Then
                        mysyntax &= m_geom.GetNonAESProperties()
                    End If

                    'the name param
                    mysyntax &= "geom=""" & m_geom.Name & """, "

                    mysyntax &= position.RCode

                    ' spline_shape starts as "-0.25", so spline_shape=-0.25 is written unless the
                    ' string is cleared. Clearing it leaves the argument out and the R default
                    ' applies.
                    If spline_shape <> "" Then
                        mysyntax &= "spline_shape=" & spline_shape & ", "
                    End If

                    ' open and rep_ends sit between spline_shape and na.rm, and both are always
                    ' written, whatever values the other settings hold.
                    If open = True Then
                        mysyntax &= "open=TRUE, "
                    Else
                        mysyntax &= "open=FALSE, "
                    End If

                    If rep_ends = True Then
                        mysyntax &= "rep_ends=TRUE, "
                    Else
                        mysyntax &= "rep_ends=FALSE, "
                    End If

                    If na_rm = True Then
                        mysyntax &= "na.rm=TRUE, "
                    Else
                        mysyntax &= "na.rm=FALSE, "
                    End If

                    If show_legend <> "" Then
                        mysyntax &= "show.legend=" & show_legend & ", "
                    End If

                    If inherit_aes = True Then
                        mysyntax &= "inherit.aes=TRUE, "
                    Else
                        mysyntax &= "inherit.aes=FALSE, "
                    End If

                    'Remove extra , 
                    If mysyntax.EndsWith(", ") = True Then
                        mysyntax = mysyntax.Substring(0, mysyntax.Length - 2)
                    End If

                    mysyntax &= ") + " & vbCrLf
                    Return mysyntax
                End Get
            End Property


        End Class

#End Region

#Region "stat_bkde"
        <System.Serializable()> Partial Public Class stat_bkde
            ''' <summary>
            ''' Holds kernel density settings that map only x, so this class has no y property.
            ''' parent refers to the owning plot and is left Nothing by the constructor.
            ''' </summary>
            Public parent As DataClass.Plot
            ''' <summary>
            ''' Uses the area geom, with only the x axis marked as applied. The density values come
            ''' from the stat, not from a y column.
            ''' </summary>
            Public Sub New()
                m_geom = New stat_geom("area")
                m_geom.is_X_Applied = True
                m_geom.is_Y_Applied = False
                m_geom.is_Z_applied = False

                ' Because there is no y property, ..density.., ..count.. and ..scaled.. are the
                ' computed values available for the y side of the area.
                ComputedVariables.Add("..x..")
                ComputedVariables.Add("..density..")
                ComputedVariables.Add("..count..")
                ComputedVariables.Add("..scaled..")
            End Sub
            Public ReadOnly Property Text As String
                Get
                    Return "stat_bkde"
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
                    Return "A kernel density estimate, useful for displaying the distribution of variables with underlying smoothness."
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
            Public Property Data() As String
                Get
                    Return m_Data
                End Get
                Set(ByVal Value As String)
                    m_Data = Value
                End Set
            End Property

            Public ReadOnly Property DataFinal() As String
                Get
                    Dim str As String
                    If DataFilter = "" Then
                        str = m_Data
                    Else
                        str = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                    End If
                    Return str
                End Get
            End Property

            Public m_geom As stat_geom
            Private m_x As String = ""
            Public Property x() As String
                Get
                    Return m_x
                End Get
                Set(ByVal Value As String)
                    m_x = Value
                End Set
            End Property

            ''' <summary>
            ''' Defaults to stack, unlike the identity default used by every other layer in this
            ''' file, so overlapping group densities are stacked.
            ''' </summary>
            Private m_position As New ggPosition("stack")
            Public Property position() As ggPosition
                Get
                    Return m_position
                End Get
                Set(ByVal Value As ggPosition)
                    m_position = Value
                End Set
            End Property

            ''' <summary>
            ''' The VB literal """normal""" is the text normal wrapped in double quotes, so the
            ''' stored value is already an R string literal. Any other kernel name set here needs
            ''' its quotes as well.
            ''' </summary>
            Private m_kernel As String = """normal"""
            Public Property kernel() As String
                Get
                    Return m_kernel
                End Get
                Set(ByVal Value As String)
                    m_kernel = Value
                End Set
            End Property

            ''' <summary>
            ''' A Boolean option that defaults to False.
            ''' </summary>
            Private m_canonical As Boolean = False
            Public Property canonical() As Boolean
                Get
                    Return m_canonical
                End Get
                Set(ByVal Value As Boolean)
                    m_canonical = Value
                End Set
            End Property

            ''' <summary>
            ''' Empty by default. Held as text so it can carry any R expression for the bandwidth.
            ''' </summary>
            Private m_bandwidth As String = ""
            Public Property bandwidth() As String
                Get
                    Return m_bandwidth
                End Get
                Set(ByVal Value As String)
                    m_bandwidth = Value
                End Set
            End Property

            ''' <summary>
            ''' The field is typed String, so the integer literal 410 is converted to the text "410"
            ''' when the field is initialised.
            ''' </summary>
            Private m_gridsize As String = 410
            Public Property gridsize() As String
                Get
                    Return m_gridsize
                End Get
                Set(ByVal Value As String)
                    m_gridsize = Value
                End Set
            End Property

            ''' <summary>
            ''' Empty by default. Held as text so it can carry an R vector expression such as c(0,
            ''' 10).
            ''' </summary>
            Private m_range_x As String = ""
            Public Property range_x() As String
                Get
                    Return m_range_x
                End Get
                Set(ByVal Value As String)
                    m_range_x = Value
                End Set
            End Property

            ''' <summary>
            ''' A Boolean option that defaults to False.
            ''' </summary>
            Private m_truncate As Boolean = False
            Public Property truncate() As Boolean
                Get
                    Return m_truncate
                End Get
                Set(ByVal Value As Boolean)
                    m_truncate = Value
                End Set
            End Property
            Private m_na_rm As Boolean = False
            Public Property na_rm() As Boolean
                Get
                    Return m_na_rm
                End Get
                Set(ByVal Value As Boolean)
                    m_na_rm = Value
                End Set
            End Property

            Private m_show_legend As String = ""
            Public Property show_legend() As String
                Get
                    Return m_show_legend
                End Get
                Set(ByVal Value As String)
                    m_show_legend = Value
                End Set
            End Property

            Private m_inherit_aes As Boolean = True
            Public Property inherit_aes() As Boolean
                Get
                    Return m_inherit_aes
                End Get
                Set(ByVal Value As Boolean)
                    m_inherit_aes = Value
                End Set
            End Property
            ''' <summary>
            ''' Filled by the constructor with four names. As in the other layers, nothing here
            ''' prevents duplicates.
            ''' </summary>
            Public ComputedVariables As New List(Of String)

        End Class
#End Region
#End Region

End Class
