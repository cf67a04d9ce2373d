' Builds ggplot2 scale terms as R source text for a set of ggthemes colour and fill scales, each
' kept as a small settings object nested in DataClass. Each class that has an RCode getter splices
' its stored strings into a ggthemes:: call in a fixed order. The class's own argument comes first
' (stata or palette), then name, breaks, labels, limits and expand, and each one is written only
' when it is non-empty. Only name is wrapped in double quotes; every other value is pasted
' unquoted, so the stored text must already be valid R. Text, Image, ToolTip and IsEnabled give
' most scales a display name, picture, hint and on/off flag, and parent holds a Plot reference.
Imports unvell.ReoGrid
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Windows.Forms

Partial Public Class DataClass

#Region "scales"


    Partial Public Class scale_colour_economist

        ''' <summary>
        ''' expand is copied into the R call without quotes, so it must hold an R expression such as
        ''' c(0, 0). An empty string leaves the argument out, and so does Nothing, because VB's
        ''' &lt;&gt; compares Nothing as equal to "".
        ''' </summary>
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' When True, RCode writes stata=TRUE as the first argument. When False, the argument is
        ''' left out altogether rather than written as stata=FALSE.
        ''' </summary>
        Public Property stata As Boolean
            Get
                Return m_stata
            End Get
            Set(value As Boolean)
                m_stata = value
            End Set
        End Property

        ''' <summary>
        ''' Builds one ggplot2 term for this scale. stata is written only when set, since ggthemes 4
        ''' dropped the argument. For example, expand "c(0, 0)" gives
        ''' ggthemes::scale_colour_economist(expand=c(0, 0)) + and then a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' Each optional argument is appended as key=value followed by a comma and space,
                ' so every piece ends the same way. The single trim further down then only has to
                ' remove the last separator.
                Dim c As String = ""
                c &= "ggthemes::scale_colour_economist("

                ' stata is placed ahead of name, so stata set with name GDP gives
                ' scale_colour_economist(stata=TRUE, name="GDP"). R matches these by name, so the
                ' order only affects how the text looks.
                If stata Then
                    c &= "stata=TRUE, "
                End If

                ' name is the one value wrapped in double quotes here, and it is inserted between
                ' them exactly as typed. The stored text should therefore not carry its own R
                ' quotes, or the quotes would be doubled up.
                If name <> "" Then
                    c &= "name=" & """" & name & """" & ", "
                End If
                ' breaks, labels and limits are pasted raw, so each must be an R expression such
                ' as a vector, a function or NULL. A bare word such as Low would be read by R as a
                ' variable name, not as text.
                If breaks <> "" Then
                    c &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    c &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    c &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    c &= "expand=" & expand & ", "
                End If

                ' The trim runs only when at least one argument was added. With nothing set, c
                ' ends with the opening parenthesis and is left alone, giving an empty call. With
                ' only expand c(0, 0), c ends "expand=c(0, 0), " and the last two characters are
                ' cut.
                If c.EndsWith(", ") Then
                    c = c.Substring(0, c.Length - 2)
                End If

                ' The trailing plus sign and line break let terms be concatenated one after
                ' another into a ggplot expression. In R the plus must be followed by another term
                ' for the whole expression to parse.
                c += ") + " & vbNewLine

                Return c
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Settings for the fill counterpart of the colour scale above. It has the same fields, the
    ''' same stata rule and the same argument order, and differs only in the emitted function name
    ''' and the picture. Serializable lets BinaryFormatter write every field, parent included, so
    ''' the Plot type must also be serializable whenever parent is set.
    ''' </summary>
    <Serializable()> Public Class scale_fill_economist
        ''' <summary>
        ''' parent is a public field, not a property, and nothing in this class assigns or reads it.
        ''' The code that creates the scale has to link it to its Plot.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' Scales start enabled. RCode never looks at this flag and returns the same text either
        ''' way, so any skipping of disabled scales must happen in the caller.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Every string setting starts as "", which RCode reads as "leave this argument out". A
        ''' fresh object therefore contributes only the arguments its defaults force.
        ''' </summary>
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        ''' <summary>
        ''' False by default, so the stata argument stays out of the output until someone sets it.
        ''' </summary>
        Private m_stata As Boolean = False
        ''' <summary>
        ''' Text is the bare ggthemes function name that RCode emits, without the ggthemes:: prefix.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_economist"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' WPF pack URI into the resources of the Norvetix assembly. All fill scales share
                ' this image.
                Return "/Norvetix;component/Images/scales/scale_fill.png"
            End Get
        End Property
        ''' <summary>
        ''' Plain read and write wrapper over m_IsEnabled, with no change notification. A bound
        ''' control will not refresh on its own when this value changes.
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
        ''' Fixed hint text. It is the same for the colour and fill versions of this scale.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Economist color scales"
            End Get
        End Property
        ''' <summary>
        ''' The setter stores the value unchanged, with no trimming or validation, so leading or
        ''' trailing spaces reach the generated R string.
        ''' </summary>
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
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
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        ''' <summary>
        ''' Same raw-expression rule as the colour scale's expand: an empty value omits the
        ''' argument, and anything else is written after expand= exactly as stored.
        ''' </summary>
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' Toggling this is the only way this class changes the first argument. No palette exists
        ''' for this scale.
        ''' </summary>
        Public Property stata As Boolean
            Get
                Return m_stata
            End Get
            Set(value As Boolean)
                m_stata = value
            End Set
        End Property
        ''' <summary>
        ''' Emits stata only when set, so a default object gives
        ''' ggthemes::scale_fill_economist() + and then a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c &= "ggthemes::scale_fill_economist("

                ' stata is checked before name, so the stata argument always comes first in the
                ' output when both are set.
                If stata Then
                    c &= "stata=TRUE, "
                End If

                ' The comparison with "" also catches Nothing, so an unset name never produces
                ' name="" in the R code.
                If name <> "" Then
                    c &= "name=" & """" & name & """" & ", "
                End If
                If breaks <> "" Then
                    c &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    c &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    c &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    c &= "expand=" & expand & ", "
                End If

                ' With stata True and nothing else, c is
                ' "ggthemes::scale_fill_economist(stata=TRUE, ". The cut leaves the text ending at
                ' stata=TRUE, ready for the closing parenthesis.
                If c.EndsWith(", ") Then
                    c = c.Substring(0, c.Length - 2)
                End If

                ' The closing parenthesis is always added, so even a scale with no arguments
                ' yields a complete call followed by the plus and a line break.
                c += ") + " & vbNewLine

                Return c
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Settings for a colour scale whose palette string only chooses between two ggthemes function
    ''' names. Unlike the palette-carrying scales further down, it never writes palette as an
    ''' argument. All other settings follow the same empty-means-omit rule.
    ''' </summary>
    <Serializable()> Public Class scale_colour_excel
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        ''' <summary>
        ''' The default holds the quoted R string "line", quotes included. Only the exact quoted
        ''' text "new" changes what RCode emits.
        ''' </summary>
        Private m_palette As String = """line"""
        ''' <summary>
        ''' The display name stays scale_colour_excel even when palette "new" makes RCode emit the
        ''' _new function.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_excel"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' Shares the common colour-scale picture with every other colour scale here.
                Return "/Norvetix;component/Images/scales/scale_colour.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Excel color scales"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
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
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' The value is compared case-sensitively against the quoted string "new". An unquoted new,
        ''' a capitalised "New" or an empty value all fall back to the plain function.
        ''' </summary>
        Public Property palette As String
            Get
                Return m_palette
            End Get
            Set(value As String)
                m_palette = value
            End Set
        End Property
        ''' <summary>
        ''' With the defaults and name "Sales" this yields
        ''' ggthemes::scale_colour_excel(name="Sales") + and then a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                ' ggthemes 4 takes no palette: "new" is scale_colour_excel_new (the Office theme),
                ' "line" and "fill" are scale_colour_excel, which has the classic line colours only.
                If palette = """new""" Then
                    ' Chosen only for the exact quoted "new". For example, palette """new""" with
                    ' name Sales gives ggthemes::scale_colour_excel_new(name="Sales") followed by
                    ' the plus and a line break.
                    c &= "ggthemes::scale_colour_excel_new("
                Else
                    ' Any other value lands here, including the empty string and Nothing, because
                    ' Nothing = "new" is False.
                    c &= "ggthemes::scale_colour_excel("
                End If

                ' From here on the argument block matches the other scales, and palette itself
                ' never appears among the arguments.
                If name <> "" Then
                    c &= "name=" & """" & name & """" & ", "
                End If
                If breaks <> "" Then
                    c &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    c &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    c &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    c &= "expand=" & expand & ", "
                End If

                ' With the default palette and no other settings, nothing was appended after the
                ' parenthesis, so the trim is skipped and the result is an empty call.
                If c.EndsWith(", ") Then
                    c = c.Substring(0, c.Length - 2)
                End If

                ' The line break comes from vbNewLine, which is the Windows carriage return and
                ' line feed pair.
                c += ") + " & vbNewLine

                Return c
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Fill version of the scale above. It uses the same palette test and the same argument block,
    ''' but emits the fill function names and shows the fill picture.
    ''' </summary>
    <Serializable()> Public Class scale_fill_excel
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        ''' <summary>
        ''' Empty by default like the other string settings, so expand is only written once a user
        ''' sets it.
        ''' </summary>
        Private m_expand As String = ""
        ''' <summary>
        ''' Stored with its R quote marks, just like the colour scale's default.
        ''' </summary>
        Private m_palette As String = """fill"""
        ''' <summary>
        ''' As with the colour version, the display name does not follow the palette choice.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_excel"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Excel color scales"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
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
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' Only the quoted "new" switches the function. Storing fill or line, with or without
        ''' quotes, makes no difference to the output.
        ''' </summary>
        Public Property palette As String
            Get
                Return m_palette
            End Get
            Set(value As String)
                m_palette = value
            End Set
        End Property
        ''' <summary>
        ''' Example: the defaults plus limits "c(0, 100)" give
        ''' ggthemes::scale_fill_excel(limits=c(0, 100)) + and then a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' The result starts empty, and the function name chosen below is always the first
                ' text in it.
                Dim c As String = ""
                ' As the colour scale: "new" is scale_fill_excel_new, "line" and "fill" are
                ' scale_fill_excel, which has the classic fill colours only.
                If palette = """new""" Then
                    ' Emitted only for the quoted "new". The remaining settings are then appended
                    ' to this call in the usual order.
                    c &= "ggthemes::scale_fill_excel_new("
                Else
                    ' Reached for the default quoted "fill" and for any other value, including
                    ' empty and Nothing.
                    c &= "ggthemes::scale_fill_excel("
                End If

                If name <> "" Then
                    c &= "name=" & """" & name & """" & ", "
                End If
                If breaks <> "" Then
                    c &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    c &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    c &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    c &= "expand=" & expand & ", "
                End If

                ' With limits c(0, 100) only, c ends "limits=c(0, 100), " and the cut removes the
                ' comma and space before the closing parenthesis.
                If c.EndsWith(", ") Then
                    c = c.Substring(0, c.Length - 2)
                End If

                c += ") + " & vbNewLine

                Return c
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Settings for a scale whose palette is passed straight through as the first R argument.
    ''' Because the default palette is non-empty, a fresh object already yields one argument.
    ''' </summary>
    <Serializable()> Public Class scale_colour_few
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        ''' <summary>
        ''' limits is pasted raw like breaks and labels, so c(0, 1) or NULL are valid values but a
        ''' bare word is not.
        ''' </summary>
        Private m_limits As String = ""
        Private m_expand As String = ""
        ''' <summary>
        ''' The default is a quoted R string, not a bare word. Removing the inner quotes would make
        ''' R look for a variable named Medium.
        ''' </summary>
        Private m_palette As String = """Medium"""
        Public ReadOnly Property Text As String
            Get
                ' Fixed display text, unaffected by the palette setting.
                Return "scale_colour_few"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                ' Hint text only. Nothing in RCode depends on it.
                Return "Color scales from Few's 'Practical Rules for Using Color in Charts'"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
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
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' The value is written after palette= exactly as stored, so another palette must be stored
        ''' with its own double quotes. Storing "" leaves the argument out, and R then uses the
        ''' function's own default.
        ''' </summary>
        Public Property palette As String
            Get
                Return m_palette
            End Get
            Set(value As String)
                m_palette = value
            End Set
        End Property
        ''' <summary>
        ''' With the defaults and labels "c('A', 'B')" this gives
        ''' ggthemes::scale_colour_few(palette="Medium", labels=c('A', 'B')) + and then a line
        ''' break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c &= "ggthemes::scale_colour_few("

                ' The palette is written first, so a bare palette value such as Dark, without
                ' quotes, would reach R as a variable name and fail when evaluated.
                If palette <> "" Then
                    c &= "palette=" & palette & ", "
                End If

                ' name gets quotes added here while palette above does not, so the two settings
                ' need different input formats.
                If name <> "" Then
                    c &= "name=" & """" & name & """" & ", "
                End If
                If breaks <> "" Then
                    c &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    c &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    c &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    c &= "expand=" & expand & ", "
                End If

                ' Under the defaults this trim always runs, because the palette argument left a
                ' trailing comma and space.
                If c.EndsWith(", ") Then
                    c = c.Substring(0, c.Length - 2)
                End If

                ' The closing part is identical in every RCode getter here, so the terms can be
                ' joined with plain string concatenation.
                c += ") + " & vbNewLine

                Return c
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Fill version of the palette-passing scale. It follows the same rules, but its default
    ''' palette differs from the colour version's.
    ''' </summary>
    <Serializable()> Public Class scale_fill_few
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        ''' <summary>
        ''' The default is the quoted "Light" rather than the colour scale's "Medium", so a fresh
        ''' fill object and a fresh colour object produce different palette arguments.
        ''' </summary>
        Private m_palette As String = """Light"""
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_few"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Color scales from Few's 'Practical Rules for Using Color in Charts'"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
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
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' The same raw-pass-through rule applies: keep the R quotes in the stored value, or store
        ''' "" to drop the argument.
        ''' </summary>
        Public Property palette As String
            Get
                Return m_palette
            End Get
            Set(value As String)
                m_palette = value
            End Set
        End Property
        ''' <summary>
        ''' With every default in place this yields ggthemes::scale_fill_few(palette="Light")
        ''' followed by the plus and a line break. Clearing palette gives an empty call instead.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c &= "ggthemes::scale_fill_few("

                ' An empty palette is skipped, so the name argument then becomes the first
                ' argument.
                If palette <> "" Then
                    c &= "palette=" & palette & ", "
                End If

                If name <> "" Then
                    c &= "name=" & """" & name & """" & ", "
                End If
                If breaks <> "" Then
                    c &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    c &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    c &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    c &= "expand=" & expand & ", "
                End If

                ' With palette """Light""" and name Area, c ends with name="Area" and a comma and
                ' space before the cut. The final call carries both arguments in that order.
                If c.EndsWith(", ") Then
                    c = c.Substring(0, c.Length - 2)
                End If

                c += ") + " & vbNewLine

                Return c
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Settings for a colour scale with neither palette nor stata. Only the five shared settings
    ''' can add arguments, so a fresh object produces an empty call.
    ''' </summary>
    <Serializable()> Public Class scale_colour_fivethirtyeight
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        ''' <summary>
        ''' All five string settings start empty, which is what makes the default call
        ''' argument-free.
        ''' </summary>
        Private m_expand As String = ""
        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_fivethirtyeight"
            End Get
        End Property
        ''' <summary>
        ''' Same picture as every other colour scale. Only Text and ToolTip tell these scales apart
        ''' in a list.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "fivethirtyeight.com color scales"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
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
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' Example: breaks c(0, 50, 100) alone gives
        ''' ggthemes::scale_colour_fivethirtyeight(breaks=c(0, 50, 100)) followed by the plus and a
        ''' line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c &= "ggthemes::scale_colour_fivethirtyeight("

                ' The argument block begins directly with name, because this class has nothing to
                ' write ahead of it.
                If name <> "" Then
                    c &= "name=" & """" & name & """" & ", "
                End If
                If breaks <> "" Then
                    c &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    c &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    c &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    c &= "expand=" & expand & ", "
                End If

                ' The trim is skipped when no setting is filled, leaving the opening parenthesis
                ' to be followed directly by the closing one.
                If c.EndsWith(", ") Then
                    c = c.Substring(0, c.Length - 2)
                End If

                c += ") + " & vbNewLine

                Return c
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Fill version of the scale above. It has no palette or stata, and its output differs only in
    ''' the function name.
    ''' </summary>
    <Serializable()> Public Class scale_fill_fivethirtyeight
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_fivethirtyeight"
            End Get
        End Property
        ''' <summary>
        ''' The fill picture is shared by all fill scales in this group.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "fivethirtyeight.com color scales"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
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
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' Built exactly like the colour version, so a change to the argument order or quoting
        ''' rules here should be mirrored there to keep the pair in step.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c &= "ggthemes::scale_fill_fivethirtyeight("

                If name <> "" Then
                    c &= "name=" & """" & name & """" & ", "
                End If
                If breaks <> "" Then
                    c &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    c &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    c &= "limits=" & limits & ", "
                End If
                ' An expand of c(0, 0) is written as expand=c(0, 0), the same as in the other
                ' scales.
                If expand <> "" Then
                    c &= "expand=" & expand & ", "
                End If

                If c.EndsWith(", ") Then
                    c = c.Substring(0, c.Length - 2)
                End If

                c += ") + " & vbNewLine

                Return c
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Settings for another colour scale without a palette. Its RCode differs from the scale above
    ''' only in the emitted function name.
    ''' </summary>
    <Serializable()> Public Class scale_colour_gdocs
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_gdocs"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                ' Display hint only. It does not feed into the generated code.
                Return "Google Docs color scales"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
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
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' Example: name Region with labels c("N", "S") gives
        ''' ggthemes::scale_colour_gdocs(name="Region", labels=c("N", "S")) followed by the plus and
        ''' a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c &= "ggthemes::scale_colour_gdocs("

                ' Quotes are added around name only. A name with a double quote inside would end
                ' the R string early, so values should avoid it.
                If name <> "" Then
                    c &= "name=" & """" & name & """" & ", "
                End If
                If breaks <> "" Then
                    c &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    c &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    c &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    c &= "expand=" & expand & ", "
                End If

                ' Only the last separator is removed. Separators between arguments stay, so any
                ' number of filled settings produces a correctly comma-separated list.
                If c.EndsWith(", ") Then
                    c = c.Substring(0, c.Length - 2)
                End If

                c += ") + " & vbNewLine

                Return c
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Fill version of the scale above. It has the same shared settings and no palette.
    ''' </summary>
    <Serializable()> Public Class scale_fill_gdocs
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_gdocs"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Google Docs color scales"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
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
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' An empty object yields ggthemes::scale_fill_gdocs() followed by the plus and a line
        ''' break. Each filled setting adds one named argument.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c &= "ggthemes::scale_fill_gdocs("

                If name <> "" Then
                    c &= "name=" & """" & name & """" & ", "
                End If
                If breaks <> "" Then
                    c &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    c &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    c &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    c &= "expand=" & expand & ", "
                End If

                ' Same trailing-separator trim as the other getters. It depends on every appended
                ' argument ending with exactly a comma and a space.
                If c.EndsWith(", ") Then
                    c = c.Substring(0, c.Length - 2)
                End If

                c += ") + " & vbNewLine

                Return c
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Settings for a colour scale that, like the few pair, passes palette through as a raw first
    ''' argument. Its default is the quoted string "default".
    ''' </summary>
    <Serializable()> Public Class scale_colour_hc
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        ''' <summary>
        ''' Stored with R quotes, so the emitted argument reads palette="default" and not a bare
        ''' name.
        ''' </summary>
        Private m_palette As String = """default"""
        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_hc"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                ' The colour and fill versions of this scale have slightly different hint texts,
                ' unlike the other pairs here.
                Return "Highcharts color scale"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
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
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' Stored text goes into the call unchanged. Set it to "" to omit the palette argument and
        ''' fall back to the R function's default.
        ''' </summary>
        Public Property palette As String
            Get
                Return m_palette
            End Get
            Set(value As String)
                m_palette = value
            End Set
        End Property
        ''' <summary>
        ''' With every default in place this yields ggthemes::scale_colour_hc(palette="default")
        ''' followed by the plus and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c &= "ggthemes::scale_colour_hc("

                ' The palette is emitted before name, the same ordering as the few scales.
                If palette <> "" Then
                    c &= "palette=" & palette & ", "
                End If

                If name <> "" Then
                    c &= "name=" & """" & name & """" & ", "
                End If
                If breaks <> "" Then
                    c &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    c &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    c &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    c &= "expand=" & expand & ", "
                End If

                ' Under the defaults the palette argument is always present, so this trim always
                ' fires unless palette has been cleared and nothing else is set.
                If c.EndsWith(", ") Then
                    c = c.Substring(0, c.Length - 2)
                End If

                c += ") + " & vbNewLine

                Return c
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Fill version of the palette-passing scale above. Its default palette is the same, and only
    ''' the function name, picture and hint differ.
    ''' </summary>
    <Serializable()> Public Class scale_fill_hc
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        ''' <summary>
        ''' Identical default to the colour version, so a fresh colour scale and a fresh fill scale
        ''' pass the same palette value.
        ''' </summary>
        Private m_palette As String = """default"""
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_hc"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Highcharts fill color scale"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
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
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        Public Property palette As String
            Get
                Return m_palette
            End Get
            Set(value As String)
                m_palette = value
            End Set
        End Property
        ''' <summary>
        ''' With palette cleared and limits c(0, 10) set, the result is
        ''' ggthemes::scale_fill_hc(limits=c(0, 10)) followed by the plus and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c &= "ggthemes::scale_fill_hc("

                ' An empty palette is skipped, just as in the colour version.
                If palette <> "" Then
                    c &= "palette=" & palette & ", "
                End If

                If name <> "" Then
                    c &= "name=" & """" & name & """" & ", "
                End If
                If breaks <> "" Then
                    c &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    c &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    c &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    c &= "expand=" & expand & ", "
                End If

                ' The trim removes only the last comma and space, leaving any earlier separators
                ' in place.
                If c.EndsWith(", ") Then
                    c = c.Substring(0, c.Length - 2)
                End If

                c += ") + " & vbNewLine

                Return c
            End Get
        End Property
    End Class

    <Serializable()> Partial Public Class scale_colour_pander
        ''' <summary>
        ''' This scale has the same field layout as the scales without a palette: a parent link, an
        ''' enabled flag that starts True, and empty strings meaning "leave out".
        ''' </summary>
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        ''' <summary>
        ''' Empty by default, matching the other scales, so it adds nothing to the output until it
        ''' is set.
        ''' </summary>
        Private m_expand As String = ""
        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_pander"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' The same colour-scale picture used by every colour class in this group.
                Return "/Norvetix;component/Images/scales/scale_colour.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Color scale from the pander package"
            End Get
        End Property
        ''' <summary>
        ''' Stored as typed. It is meant to be quoted when it is written into R code, as in the
        ''' other scales.
        ''' </summary>
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
    End Class

#End Region


End Class
