' Holds serializable plot-layer objects that turn user settings into fragments of R ggplot2 code.
' ggPosition stores the settings for one position adjustment and renders them as a "position=..."
' argument, which geom_point and geom_bar append through position.RCode. Each geom class gets a
' geom_aes in its constructor, which is handed the geom's kind and the geom itself. The RCode
' properties read aes.Data, aes.DataFinal, GetAESProperties and GetNonAESProperties to assemble a
' "geom_x(...) + " call with a line break. Every argument fragment ends with ", ", and the last
' separator is trimmed before the closing parenthesis, so the order of appends fixes the argument
' order.
Partial Public Class DataClass

#Region "Plot Objects"
#Region "Positions"
    <Serializable()> _
    Partial Public Class ggPosition
        ''' <summary>
        ''' Selects which branch RCode takes. The constructor overwrites this "identity" default, so
        ''' a geom's own default kind wins unless the property is set later.
        ''' </summary>
        Private m_position As String = "identity"
        Public Property position As String
            Get
                Return m_position
            End Get
            Set(ByVal value As String)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Used only when position is "dodge". An empty value drops the width argument so R applies
        ''' its own default. The text is pasted unquoted, so it must be a valid R expression such as
        ''' "0.9".
        ''' </summary>
        Private m_Pos_Dodge_Width As String = ""
        Public Property Pos_Dodge_Width As String
            Get
                Return m_Pos_Dodge_Width
            End Get
            Set(ByVal value As String)
                m_Pos_Dodge_Width = value
            End Set
        End Property

        ''' <summary>
        ''' Nudge offsets are read only for "nudge". Each one may be empty on its own, and RCode
        ''' emits just the non-empty ones.
        ''' </summary>
        Private m_Pos_Nudge_x As String = ""
        Public Property Pos_Nudge_x As String
            Get
                Return m_Pos_Nudge_x
            End Get
            Set(ByVal value As String)
                m_Pos_Nudge_x = value
            End Set
        End Property

        ''' <summary>
        ''' The vertical nudge offset, emitted as y= when non-empty.
        ''' </summary>
        Private m_Pos_Nudge_y As String = ""
        Public Property Pos_Nudge_y As String
            Get
                Return m_Pos_Nudge_y
            End Get
            Set(ByVal value As String)
                m_Pos_Nudge_y = value
            End Set
        End Property

        ''' <summary>
        ''' Jitter settings are read only for "jitter". The height field keeps its spelling as it
        ''' stands but is emitted under the R argument name height.
        ''' </summary>
        Private m_Pos_Jitter_Width As String = ""
        Public Property Pos_Jitter_Width As String
            Get
                Return m_Pos_Jitter_Width
            End Get
            Set(ByVal value As String)
                m_Pos_Jitter_Width = value
            End Set
        End Property

        ''' <summary>
        ''' Emitted as height= when non-empty, alone or after width.
        ''' </summary>
        Private m_Pos_Jitter_Heigth As String = ""
        Public Property Pos_Jitter_Heigth As String
            Get
                Return m_Pos_Jitter_Heigth
            End Get
            Set(ByVal value As String)
                m_Pos_Jitter_Heigth = value
            End Set
        End Property

        ''' <summary>
        ''' The three jitterdodge values are each optional. RCode has a branch for all eight
        ''' empty/non-empty combinations, so every mix yields a call.
        ''' </summary>
        Private m_Pos_JitterDodge_JitterWidth As String = ""
        Public Property Pos_JitterDodge_JitterWidth As String
            Get
                Return m_Pos_JitterDodge_JitterWidth
            End Get
            Set(ByVal value As String)
                m_Pos_JitterDodge_JitterWidth = value
            End Set
        End Property

        ''' <summary>
        ''' Rendered as the jitter.height argument of position_jitterdodge.
        ''' </summary>
        Private m_Pos_JitterDodge_JitterHeigth As String = ""
        Public Property Pos_JitterDodge_JitterHeigth As String
            Get
                Return m_Pos_JitterDodge_JitterHeigth
            End Get
            Set(ByVal value As String)
                m_Pos_JitterDodge_JitterHeigth = value
            End Set
        End Property

        ''' <summary>
        ''' Rendered as the dodge.width argument of position_jitterdodge.
        ''' </summary>
        Private m_Pos_JitterDodge_DodgeWidth As String = ""
        Public Property Pos_JitterDodge_DodgeWidth As String
            Get
                Return m_Pos_JitterDodge_DodgeWidth
            End Get
            Set(ByVal value As String)
                m_Pos_JitterDodge_DodgeWidth = value
            End Set
        End Property

        ''' <summary>
        ''' Stack settings are always written for "stack" and never skipped when empty, unlike
        ''' dodge. They must therefore stay non-empty R literals; the defaults "1" and "FALSE" give
        ''' "position_stack(vjust=1, reverse=FALSE)".
        ''' </summary>
        Private m_Pos_stack_vjust As String = "1"
        Public Property Pos_stack_vjust As String
            Get
                Return m_Pos_stack_vjust
            End Get
            Set(ByVal value As String)
                m_Pos_stack_vjust = value
            End Set
        End Property

        ''' <summary>
        ''' Pasted as the R logical for reverse, so it needs R spelling such as TRUE or FALSE.
        ''' </summary>
        Private m_Pos_stack_reverse As String = "FALSE"
        Public Property Pos_stack_reverse As String
            Get
                Return m_Pos_stack_reverse
            End Get
            Set(ByVal value As String)
                m_Pos_stack_reverse = value
            End Set
        End Property

        ''' <summary>
        ''' Fill settings follow the same always-emitted rule as the stack settings and must remain
        ''' valid R literals.
        ''' </summary>
        Private m_Pos_fill_vjust As String = "1"
        Public Property Pos_fill_vjust As String
            Get
                Return m_Pos_fill_vjust
            End Get
            Set(ByVal value As String)
                m_Pos_fill_vjust = value
            End Set
        End Property

        ''' <summary>
        ''' Emitted unquoted as reverse= for "fill".
        ''' </summary>
        Private m_Pos_fill_reverse As String = "FALSE"
        Public Property Pos_fill_reverse As String
            Get
                Return m_Pos_fill_reverse
            End Get
            Set(ByVal value As String)
                m_Pos_fill_reverse = value
            End Set
        End Property

        ''' <summary>
        ''' Starts from "position=" and appends one R call followed by ", ", so a geom can
        ''' concatenate it directly. An empty position returns "" and the geom omits the argument
        ''' altogether. A kind not listed falls through and returns only the prefix. Example:
        ''' position "dodge" with width "0.9" gives "position=position_dodge(width=0.9), ".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = "position="

                Select Case position
                    ' Clearing the prefix lets callers append the result unconditionally.
                    Case ""
                        str = ""
                    Case "identity"
                        str &= "position_identity(), "
                    Case "dodge"
                        ' An empty width produces the bare call rather than "width=", which R
                        ' would reject.
                        If Pos_Dodge_Width <> "" Then
                            str &= "position_dodge(width=" & Pos_Dodge_Width & "), "
                        Else
                            str &= "position_dodge(), "
                        End If
                    Case "stack"
                        ' Reads the backing fields directly. These hold the same values the
                        ' properties expose.
                        str &= "position_stack(vjust=" & m_Pos_stack_vjust & ", reverse=" & m_Pos_stack_reverse & "), "
                    Case "fill"
                        str &= "position_fill(vjust=" & m_Pos_fill_vjust & ", reverse=" & m_Pos_fill_reverse & "), "
                    Case "nudge"
                        ' The four branches cover every empty/non-empty pair of x and y, so
                        ' exactly one matches. For example, x "0.1" with y "" gives
                        ' "position_nudge(x=0.1), ".
                        If Pos_Nudge_x = "" And Pos_Nudge_y = "" Then
                            str &= "position_nudge(), "
                        ElseIf Pos_Nudge_x <> "" And Pos_Nudge_y = "" Then
                            str &= "position_nudge(x=" & Pos_Nudge_x & "), "
                        ElseIf Pos_Nudge_x = "" And Pos_Nudge_y <> "" Then
                            str &= "position_nudge(y=" & Pos_Nudge_y & "), "
                        ElseIf Pos_Nudge_x <> "" And Pos_Nudge_y <> "" Then
                            str &= "position_nudge(x=" & Pos_Nudge_x & ", y=" & Pos_Nudge_y & "), "
                        End If

                    Case "jitter"
                        ' The same four-way split as nudge. Width "0.2" with an empty height gives
                        ' "position_jitter(width=0.2), ". The space before "=" in the combined
                        ' form is harmless in R.
                        If Pos_Jitter_Width = "" And Pos_Jitter_Heigth = "" Then
                            str &= "position_jitter(), "
                        ElseIf Pos_Jitter_Width <> "" And Pos_Jitter_Heigth = "" Then
                            str &= "position_jitter(width=" & Pos_Jitter_Width & "), "
                        ElseIf Pos_Jitter_Width = "" And Pos_Jitter_Heigth <> "" Then
                            str &= "position_jitter(height=" & Pos_Jitter_Heigth & "), "
                        ElseIf Pos_Jitter_Width <> "" And Pos_Jitter_Heigth <> "" Then
                            str &= "position_jitter(width=" & Pos_Jitter_Width & ", height =" & Pos_Jitter_Heigth & "), "
                        End If

                    Case "jitterdodge"
                        ' Each branch tests all three values, so their order does not matter and
                        ' exactly one matches. Example: jitter width "" with height "0.1" and
                        ' dodge width "0.75" lands on the jitter.height/dodge.width branch, giving
                        ' "position_jitterdodge(jitter.height=0.1, dodge.width=0.75), ".
                        If Pos_JitterDodge_JitterWidth = "" And Pos_JitterDodge_JitterHeigth = "" And Pos_JitterDodge_DodgeWidth = "" Then
                            str &= "position_jitterdodge(), "
                        ElseIf Pos_JitterDodge_JitterWidth <> "" And Pos_JitterDodge_JitterHeigth = "" And Pos_JitterDodge_DodgeWidth = "" Then
                            str &= "position_jitterdodge(jitter.width=" & Pos_JitterDodge_JitterWidth & "), "
                        ElseIf Pos_JitterDodge_JitterWidth <> "" And Pos_JitterDodge_JitterHeigth <> "" And Pos_JitterDodge_DodgeWidth = "" Then
                            str &= "position_jitterdodge(jitter.width=" & Pos_JitterDodge_JitterWidth & ", jitter.height=" & Pos_JitterDodge_JitterHeigth & "), "
                        ElseIf Pos_JitterDodge_JitterWidth = "" And Pos_JitterDodge_JitterHeigth <> "" And Pos_JitterDodge_DodgeWidth = "" Then
                            str &= "position_jitterdodge(jitter.height=" & Pos_JitterDodge_JitterHeigth & "), "
                        ElseIf Pos_JitterDodge_JitterWidth = "" And Pos_JitterDodge_JitterHeigth <> "" And Pos_JitterDodge_DodgeWidth <> "" Then
                            str &= "position_jitterdodge(jitter.height=" & Pos_JitterDodge_JitterHeigth & ", dodge.width=" & Pos_JitterDodge_DodgeWidth & "), "
                        ElseIf Pos_JitterDodge_JitterWidth = "" And Pos_JitterDodge_JitterHeigth = "" And Pos_JitterDodge_DodgeWidth <> "" Then
                            str &= "position_jitterdodge(dodge.width=" & Pos_JitterDodge_DodgeWidth & "), "
                        ElseIf Pos_JitterDodge_JitterWidth <> "" And Pos_JitterDodge_JitterHeigth <> "" And Pos_JitterDodge_DodgeWidth <> "" Then
                            str &= "position_jitterdodge(jitter.width=" & Pos_JitterDodge_JitterWidth & ", jitter.height=" & Pos_JitterDodge_JitterHeigth & ", dodge.width=" & Pos_JitterDodge_DodgeWidth & "), "
                        ElseIf Pos_JitterDodge_JitterWidth <> "" And Pos_JitterDodge_JitterHeigth = "" And Pos_JitterDodge_DodgeWidth <> "" Then
                            str &= "position_jitterdodge(jitter.width=" & Pos_JitterDodge_JitterWidth & ", dodge.width=" & Pos_JitterDodge_DodgeWidth & "), "
                        End If

                End Select
                ' The result keeps its trailing ", ", and the geom's final trim removes it when
                ' this is the last argument.
                Return str
            End Get
        End Property
        ''' <summary>
        ''' Sets the backing field, so the given kind replaces the "identity" initializer. Geoms
        ''' pass "identity" or "stack" as their default.
        ''' </summary>
        Public Sub New(ByVal Position As String)
            m_position = Position
        End Sub
    End Class
#End Region


#Region "Points, etc."

    <Serializable()> _
    Partial Public Class geom_blank
        ''' <summary>
        ''' The owning Plot, set by the constructor. Nothing in this class's code reads it.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' Defaults to enabled. RCode does not consult it, so whether a disabled layer is skipped
        ''' is up to the code that collects the layers.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Fixed display name of the layer type.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "geom_blank"
            End Get

        End Property

        ''' <summary>
        ''' Resource path to the icon shown for this layer type.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_blank.png"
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

        ''' <summary>
        ''' Fixed help text for display; it does not influence RCode.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "The blank geom draws Nothing, but can be a useful way Of ensuring common scales between different plots."
            End Get

        End Property

        ''' <summary>
        ''' Created by the constructor. RCode dereferences it without a check, so assigning Nothing
        ''' makes RCode throw.
        ''' </summary>
        Private m_aes As geom_aes
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As geom_aes)
                m_aes = value
            End Set
        End Property


        Private m_stat As String = "binhex"
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Builds "geom_blank(" plus optional data, an optional aes(...) group and the
        ''' non-aesthetic text, then closes with ") +" and a line break. With no data and aesthetics
        ''' "x=a, ", the result is "geom_blank(aes(x=a)) +" followed by the line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim strR As String = ""

                strR = "geom_blank("

                ' Data decides whether the argument appears, but DataFinal supplies the text
                ' written after "data=".
                If aes.Data <> "" Then
                    strR &= "data=" & aes.DataFinal & ", "
                End If


                ' Aesthetic mappings go inside aes( ... ); an empty string means the aes group is
                ' left out.
                Dim AESprop As String = aes.GetAESProperties()


                If AESprop <> "" Then
                    strR &= "aes(" & AESprop
                    ' Trims the mapping list's own trailing separator so the parenthesis closes
                    ' right after the last mapping: "aes(x=a, " becomes "aes(x=a)" before ", " is
                    ' re-added.
                    If strR.EndsWith(", ") Then strR = strR.Substring(0, strR.Length - 2)
                    strR &= "), "
                End If

                ' Appended as returned. Any trailing ", " it carries is removed by the final trim.
                Dim nonAESprop As String = aes.GetNonAESProperties()

                If nonAESprop <> "" Then strR &= nonAESprop

                ' Every fragment ends in ", ", so removing the last one leaves a well-formed
                ' argument list. With nothing added, "geom_blank(" has no separator to remove and
                ' closes as "geom_blank()".
                If strR.EndsWith(", ") Then strR = strR.Substring(0, strR.Length - 2)

                strR &= ") +"
                strR &= vbCrLf
                Return strR
            End Get
        End Property

        ''' <summary>
        ''' Sets parent before creating the aes, and passes "blank" and this geom so the geom_aes
        ''' knows which layer kind it serves.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("blank", Me)
        End Sub
    End Class

    <Serializable()> _
    Partial Public Class geom_point
        ''' <summary>
        ''' The owning Plot, supplied by the constructor and not read here.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Defaults to enabled; RCode ignores it.
        ''' </summary>
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property Text As String
            Get
                Return "geom_point"
            End Get

        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_point.png"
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
                Return "The point geom Is used To create scatterplots."
            End Get

        End Property

        ''' <summary>
        ''' Set in the constructor. RCode calls into it directly, so it must not be Nothing.
        ''' </summary>
        Private m_aes As geom_aes
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As geom_aes)
                m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Each point layer gets its own ggPosition, starting as "identity", so changing one
        ''' layer's position does not affect another.
        ''' </summary>
        Private m_position As New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property


        ''' <summary>
        ''' Emitted in double quotes when non-empty, as stat="identity". An empty value omits the
        ''' argument.
        ''' </summary>
        Private m_stat As String = "identity"
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property


        ''' <summary>
        ''' Always written out, as na.rm=T or na.rm=F, never omitted.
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
        ''' Kept as text so that empty can mean "omit". A non-empty value is pasted unquoted and
        ''' must be an R value such as TRUE, FALSE or NA.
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
        ''' Always written, as inherit.aes=T or inherit.aes=F.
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
        ''' Argument order is data, aes(...), non-aesthetic settings, position, stat, na.rm,
        ''' show.legend, inherit.aes. With default settings and aesthetics "x=a, y=b, " it yields
        ''' "geom_point(aes(x=a, y=b), position=position_identity(), stat="identity", na.rm=F,
        ''' inherit.aes=T) + " and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim strR As String = ""

                strR &= "geom_point("


                If aes.Data <> "" Then
                    strR &= "data=" & aes.DataFinal & ", "
                End If

                Dim AESprop As String = aes.GetAESProperties()


                If AESprop <> "" Then
                    strR &= "aes(" & AESprop
                    If strR.EndsWith(", ") Then strR = strR.Substring(0, strR.Length - 2)
                    strR &= "), "
                End If

                Dim nonAESprop As String = aes.GetNonAESProperties()

                If nonAESprop <> "" Then strR &= nonAESprop

                ' Appended unconditionally. It contributes either nothing or a fragment that
                ' already ends in ", ".
                strR &= position.RCode

                ' The doubled quotes in the literal put R string quotes around the stat name.
                If stat <> "" Then strR &= "stat=""" & stat & """, "

                If na_rm = True Then
                    strR &= "na.rm=T, "
                Else
                    strR &= "na.rm=F, "
                End If

                If show_legend <> "" Then strR &= "show.legend=" & show_legend & ", "

                If inherit_aes = True Then
                    strR &= "inherit.aes=T, "
                Else
                    strR &= "inherit.aes=F, "
                End If

                ' Removes the separator left by the last fragment before closing the call.
                If strR.EndsWith(", ") Then strR = strR.Substring(0, strR.Length - 2)

                ' The trailing "+" and line break let the next ggplot2 term follow on its own
                ' line.
                strR &= ") + " & vbCrLf


                Return strR
            End Get
        End Property

        ''' <summary>
        ''' Creates the aes with kind "point" and this layer as owner; the position and stat keep
        ''' their field defaults.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("point", Me)
        End Sub
    End Class

    <Serializable()> _
    Partial Public Class geom_abline
        ''' <summary>
        ''' The owning Plot from the constructor.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property Text As String
            Get
                Return "geom_abline"
            End Get

        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_abline.png "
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
                Return "Line specified by slope And intercept."
            End Get

        End Property

        ''' <summary>
        ''' Created by the constructor and required by RCode.
        ''' </summary>
        Private m_aes As geom_aes
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As geom_aes)
                m_aes = value
            End Set
        End Property



        ''' <summary>
        ''' Held for the layer, but this RCode does not write a stat argument.
        ''' </summary>
        Private m_stat As String = "identity"
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property


        ''' <summary>
        ''' Always emitted, here spelled na.rm=TRUE or na.rm=FALSE.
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
        ''' Empty omits show.legend; otherwise the text is pasted unquoted as an R value.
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
        ''' Same assembly as geom_point but without position, stat or inherit.aes arguments. With no
        ''' data and no settings it gives "geom_abline(na.rm=FALSE) + " and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim strR As String = ""

                strR &= "geom_abline("


                If aes.Data <> "" Then
                    strR &= "data=" & aes.DataFinal & ", "
                End If


                Dim AESprop As String = aes.GetAESProperties()


                If AESprop <> "" Then
                    strR &= "aes(" & AESprop
                    ' Strips the mapping list's trailing separator so the aes group closes
                    ' cleanly.
                    If strR.EndsWith(", ") Then strR = strR.Substring(0, strR.Length - 2)
                    strR &= "), "
                End If

                Dim nonAESprop As String = aes.GetNonAESProperties()

                If nonAESprop <> "" Then strR &= nonAESprop

                If na_rm = True Then
                    strR &= "na.rm=TRUE, "
                Else
                    strR &= "na.rm=FALSE, "
                End If

                If show_legend <> "" Then strR &= "show.legend=" & show_legend & ", "

                ' Drops the last ", " left by na.rm or show.legend.
                If strR.EndsWith(", ") Then strR = strR.Substring(0, strR.Length - 2)

                strR &= ") + " & vbCrLf


                Return strR
            End Get
        End Property

        ''' <summary>
        ''' Creates the aes with kind "abline" and this layer as owner.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("abline", Me)
        End Sub
    End Class

    <Serializable()> _
    Partial Public Class geom_hline
        ''' <summary>
        ''' The owning Plot from the constructor.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property Text As String
            Get
                Return "geom_hline"
            End Get

        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_hline.png "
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
                Return "Horizontal line specified y intercept."
            End Get

        End Property

        ''' <summary>
        ''' Created by the constructor and required by RCode.
        ''' </summary>
        Private m_aes As geom_aes
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As geom_aes)
                m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Kept with the layer; RCode below does not emit it.
        ''' </summary>
        Private m_stat As String = "identity"
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property


        ''' <summary>
        ''' Always written, as na.rm=TRUE or na.rm=FALSE.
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
        ''' Empty omits show.legend; otherwise the text is pasted unquoted.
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
        ''' Builds the same argument sequence as geom_abline under the name geom_hline: data,
        ''' aes(...), non-aesthetic text, na.rm, show.legend.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim strR As String = ""

                strR &= "geom_hline("


                If aes.Data <> "" Then
                    strR &= "data=" & aes.DataFinal & ", "
                End If


                Dim AESprop As String = aes.GetAESProperties()


                If AESprop <> "" Then
                    strR &= "aes(" & AESprop
                    If strR.EndsWith(", ") Then strR = strR.Substring(0, strR.Length - 2)
                    strR &= "), "
                End If

                Dim nonAESprop As String = aes.GetNonAESProperties()

                If nonAESprop <> "" Then strR &= nonAESprop

                If na_rm = True Then
                    strR &= "na.rm=TRUE, "
                Else
                    strR &= "na.rm=FALSE, "
                End If

                If show_legend <> "" Then strR &= "show.legend=" & show_legend & ", "


                ' Every fragment ends in ", ", so only the final one is removed here.
                If strR.EndsWith(", ") Then strR = strR.Substring(0, strR.Length - 2)

                strR &= ") + " & vbCrLf


                Return strR
            End Get
        End Property

        ''' <summary>
        ''' Creates the aes with kind "hline" and this layer as owner.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("hline", Me)
        End Sub
    End Class

    <Serializable()> _
    Partial Public Class geom_vline
        ''' <summary>
        ''' The owning Plot from the constructor.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property Text As String
            Get
                Return "geom_vline"
            End Get

        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_vline.png "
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
                Return "Vertical line specified by x intercept."
            End Get

        End Property

        ''' <summary>
        ''' Created by the constructor and required by RCode.
        ''' </summary>
        Private m_aes As geom_aes
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As geom_aes)
                m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Kept with the layer; RCode below does not emit it.
        ''' </summary>
        Private m_stat As String = "identity"
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property


        ''' <summary>
        ''' Always written, as na.rm=TRUE or na.rm=FALSE.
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
        ''' Empty omits show.legend; otherwise the text is pasted unquoted.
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
        ''' Same argument sequence as geom_hline under the name geom_vline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim strR As String = ""

                strR &= "geom_vline("


                If aes.Data <> "" Then
                    strR &= "data=" & aes.DataFinal & ", "
                End If


                Dim AESprop As String = aes.GetAESProperties()


                If AESprop <> "" Then
                    strR &= "aes(" & AESprop
                    If strR.EndsWith(", ") Then strR = strR.Substring(0, strR.Length - 2)
                    strR &= "), "
                End If

                Dim nonAESprop As String = aes.GetNonAESProperties()

                If nonAESprop <> "" Then strR &= nonAESprop

                If na_rm = True Then
                    strR &= "na.rm=TRUE, "
                Else
                    strR &= "na.rm=FALSE, "
                End If

                If show_legend <> "" Then strR &= "show.legend=" & show_legend & ", "


                ' Removes the final separator before the closing parenthesis.
                If strR.EndsWith(", ") Then strR = strR.Substring(0, strR.Length - 2)

                strR &= ") + " & vbCrLf


                Return strR
            End Get
        End Property

        ''' <summary>
        ''' Creates the aes with kind "vline" and this layer as owner.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("vline", Me)
        End Sub
    End Class

    <Serializable()> _
    Partial Public Class geom_bar
        ''' <summary>
        ''' The owning Plot from the constructor.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property Text As String
            Get
                Return "geom_bar"
            End Get

        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_bar.png"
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
                Return "Bars, rectangles with bases on x-axis"
            End Get

        End Property

        ''' <summary>
        ''' Created by the constructor and required by RCode.
        ''' </summary>
        Private m_aes As geom_aes
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As geom_aes)
                m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Bars start as "stack", so by default RCode writes position_stack with the stack fields'
        ''' vjust and reverse.
        ''' </summary>
        Private m_position As New ggPosition("stack")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to "count" and is emitted quoted; clearing it omits the stat argument.
        ''' </summary>
        Private m_stat As String = "count"
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' An empty value omits width; otherwise it is pasted unquoted and must be an R number or
        ''' expression.
        ''' </summary>
        Private m_width As String = ""
        Public Property width As String
            Get
                Return m_width
            End Get
            Set(ByVal value As String)
                m_width = value
            End Set
        End Property

        ''' <summary>
        ''' Always written, as na.rm=TRUE or na.rm=FALSE.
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
        ''' Empty omits show.legend; otherwise the text is pasted unquoted.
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
        ''' Always written, as inherit.aes=TRUE or inherit.aes=FALSE.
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
        ''' Argument order is data, aes(...), non-aesthetic text, position, stat, width, na.rm,
        ''' show.legend, inherit.aes. With defaults and no mappings it yields
        ''' "geom_bar(position=position_stack(vjust=1, reverse=FALSE), stat="count", na.rm=FALSE,
        ''' inherit.aes=TRUE) + " and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim strR As String = ""

                strR &= "geom_bar("


                If aes.Data <> "" Then
                    strR &= "data=" & aes.DataFinal & ", "
                End If
                Dim AESprop As String = aes.GetAESProperties()


                If AESprop <> "" Then
                    strR &= "aes(" & AESprop
                    If strR.EndsWith(", ") Then strR = strR.Substring(0, strR.Length - 2)
                    strR &= "), "
                End If

                Dim nonAESprop As String = aes.GetNonAESProperties()

                If nonAESprop <> "" Then strR &= nonAESprop

                ' Its fragment already ends in ", " or is empty, so no separator is added here.
                strR &= position.RCode

                If stat <> "" Then strR &= "stat=""" & stat & """, "

                ' Placed after stat, so R receives width as a named argument whatever its
                ' position.
                If width <> "" Then strR &= "width=" & width & ", "

                If na_rm = True Then
                    strR &= "na.rm=TRUE, "
                Else
                    strR &= "na.rm=FALSE, "
                End If

                If show_legend <> "" Then strR &= "show.legend=" & show_legend & ", "


                If inherit_aes = True Then
                    strR &= "inherit.aes=TRUE, "
                Else
                    strR &= "inherit.aes=FALSE, "
                End If

                ' Trims the separator from the last fragment, which is always inherit.aes here.
                If strR.EndsWith(", ") Then strR = strR.Substring(0, strR.Length - 2)

                strR &= ") + " & vbCrLf


                Return strR
            End Get
        End Property

        ''' <summary>
        ''' Creates the aes with kind "bar" and this layer as owner.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("bar", Me)
        End Sub
    End Class

    <Serializable()> _
    Partial Public Class geom_col
        ''' <summary>
        ''' The owning Plot, set by the constructor.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True

        ''' <summary>
        ''' Backing store for the layer's aesthetics; the constructor assigns it through the aes
        ''' member.
        ''' </summary>
        Private m_aes As geom_aes

        ''' <summary>
        ''' Starts as "stack", like geom_bar, in a separate instance for each layer.
        ''' </summary>
        Private m_position As New ggPosition("stack")

        ''' <summary>
        ''' Starts empty, unlike geom_bar's "count", which by the pattern of the other RCode
        ''' builders would mean no stat argument is written.
        ''' </summary>
        Private m_stat As String = ""

        ''' <summary>
        ''' Empty by default; by the pattern of the other builders, empty means the width argument
        ''' is left out.
        ''' </summary>
        Private m_width As String = ""

        Private m_na_rm As Boolean = False

        Private m_show_legend As String = ""

        Private m_inherit_aes As Boolean = True

        Public ReadOnly Property Text As String
            Get
                Return "geom_col"
            End Get

        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_col.png"
            End Get

        End Property

        ''' <summary>
        ''' Sets parent first, then creates the aes with kind "col" and this layer as owner.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("col", Me)
        End Sub
    End Class


#End Region

#End Region

End Class
