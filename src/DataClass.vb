' Defines the serializable data types the application stores: application settings, a project
' holding its datasets and plots, editor and console highlighting settings, log entries, and plot
' definitions. Most of these types only wrap fields in properties. Plot carries the logic: RCode
' builds a ggplot2 assignment from its aesthetic strings, from DataFinal (the data, optionally
' wrapped in subset), and from the RCode of each enabled entry in Objects. When a background map
' is on, MapArguments supplies the arguments for ggmap::get_map. The map property setters share
' one side effect: each one passes R text to Functions.StreamInput that deletes that plot's cached
' map variable.
Partial Public Class DataClass

#Region "Settings"
    ''' <summary>
    ''' Application preferences. Each property is a bare field wrapper with no validation, so a
    ''' fresh instance carries exactly the initializer values below.
    ''' </summary>
    <Serializable()> Public Class App_Settings
        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so callers can compare it with "" or call
        ''' string members without a null check.
        ''' </summary>
        Private m_RConnection As String = ""
        Public Property RConnection As String
            Get
                Return m_RConnection
            End Get
            Set(value As String)
                m_RConnection = value
            End Set
        End Property

        ''' <summary>
        ''' Sound_Dataset, Sound_Plot and Sound_Log all default to True, so a fresh settings object
        ''' has all three switched on.
        ''' </summary>
        Private m_sound_Dataset As Boolean = True
        Public Property Sound_Dataset As Boolean
            Get
                Return m_sound_Dataset
            End Get
            Set(value As Boolean)
                m_sound_Dataset = value
            End Set
        End Property

        Private m_sound_Plot As Boolean = True
        Public Property Sound_Plot As Boolean
            Get
                Return m_sound_Plot
            End Get
            Set(value As Boolean)
                m_sound_Plot = value
            End Set
        End Property

        Private m_sound_Log As Boolean = True
        Public Property Sound_Log As Boolean
            Get
                Return m_sound_Log
            End Get
            Set(value As Boolean)
                m_sound_Log = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to True. Like every property here, it is only stored; nothing in this class
        ''' reacts when it changes.
        ''' </summary>
        Private m_AutoExecuteDataset As Boolean = True
        Public Property AutoExecuteDataset As Boolean
            Get
                Return m_AutoExecuteDataset
            End Get
            Set(value As Boolean)
                m_AutoExecuteDataset = value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the live list, so callers can add or remove paths in place. The
        ''' setter replaces the reference outright, and a Nothing assigned there is kept as is.
        ''' </summary>
        Private m_ProjectFiles As New List(Of String)
        Public Property ProjectFiles As List(Of String)
            Get
                Return m_ProjectFiles
            End Get
            Set(value As List(Of String))
                m_ProjectFiles = value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to 96, the standard Windows logical DPI. Any integer is accepted, including
        ''' zero or negative values.
        ''' </summary>
        Private m_DPI As Integer = 96
        Public Property DPI As Integer
            Get
                Return m_DPI
            End Get
            Set(value As Integer)
                m_DPI = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Container for one project's content. Both lists are typed As Object, so any member used on
    ''' their items is resolved only at run time.
    ''' </summary>
    <Serializable()> Public Class App_Project

        ''' <summary>
        ''' Starts as an empty list, so a new project can be filled without creating the list first.
        ''' The setter can replace it with Nothing.
        ''' </summary>
        Private m_DataSets As New List(Of Object)
        Public Property DataSets As List(Of Object)
            Get
                Return m_DataSets
            End Get
            Set(value As List(Of Object))
                m_DataSets = value
            End Set
        End Property
        ''' <summary>
        ''' Holds the project's plots as untyped objects. Code that reads them must cast or rely on
        ''' late binding to reach members such as RCode.
        ''' </summary>
        Private m_Plots As New List(Of Object)
        Public Property Plots As List(Of Object)
            Get
                Return m_Plots
            End Get
            Set(value As List(Of Object))
                m_Plots = value
            End Set
        End Property

    End Class
#End Region

#Region "FasteR Settings"

    ''' <summary>
    ''' Highlighting settings for two areas: properties beginning with Document_ and properties
    ''' beginning with Console_. Each token category has a switch, a font style and two colours, all
    ''' stored as strings. Only a few fields have initializers, so in a fresh instance most switches
    ''' are False and most style and colour strings are Nothing.
    ''' </summary>
    <Serializable()> Public Class FasteR_Settings

        ''' <summary>
        ''' The only switch in the class that defaults to True. Every category switch below starts
        ''' False.
        ''' </summary>
        Private m_Document_Syntax_IsUsed As Boolean = True
        Public Property Document_Syntax_IsUsed As Boolean
            Get
                Return m_Document_Syntax_IsUsed
            End Get
            Set(value As Boolean)
                m_Document_Syntax_IsUsed = value
            End Set
        End Property
        ''' <summary>
        ''' Color.ToString gives the #AARRGGBB form, here "#FF000000". Keeping the colour as text
        ''' lets the object serialize as strings and booleans only; WPF's ColorConverter can parse
        ''' it back.
        ''' </summary>
        Private m_Document_Syntax_ForeColor As String = System.Windows.Media.Colors.Black.ToString
        Public Property Document_Syntax_ForeColor As String
            Get
                Return m_Document_Syntax_ForeColor
            End Get
            Set(value As String)
                m_Document_Syntax_ForeColor = value
            End Set
        End Property
        ''' <summary>
        ''' Starts as "#FFFFFFFF" by the same Color.ToString conversion. The matching Console_
        ''' colours have no initializer and start as Nothing.
        ''' </summary>
        Private m_Document_Syntax_BackColor As String = System.Windows.Media.Colors.White.ToString
        Public Property Document_Syntax_BackColor As String
            Get
                Return m_Document_Syntax_BackColor
            End Get
            Set(value As String)
                m_Document_Syntax_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' This field and the other category fields below have no initializer. Boolean switches
        ''' start False and string fields start as Nothing, not "", so readers must handle Nothing
        ''' before using them as text.
        ''' </summary>
        Private m_Document_Syntax_KnownFunctions_IsUsed As Boolean
        Public Property Document_Syntax_KnownFunctions_IsUsed As Boolean
            Get
                Return m_Document_Syntax_KnownFunctions_IsUsed
            End Get
            Set(value As Boolean)
                m_Document_Syntax_KnownFunctions_IsUsed = value
            End Set
        End Property
        ''' <summary>
        ''' The font style is kept as free text. This class never parses or checks it, so any
        ''' string, or Nothing, is accepted.
        ''' </summary>
        Private m_Document_Syntax_KnownFunctions_FontStyle As String
        Public Property Document_Syntax_KnownFunctions_FontStyle As String
            Get
                Return m_Document_Syntax_KnownFunctions_FontStyle
            End Get
            Set(value As String)
                m_Document_Syntax_KnownFunctions_FontStyle = value
            End Set
        End Property
        Private m_Document_Syntax_KnownFunctions_ForeColor As String
        Public Property Document_Syntax_KnownFunctions_ForeColor As String
            Get
                Return m_Document_Syntax_KnownFunctions_ForeColor
            End Get
            Set(value As String)
                m_Document_Syntax_KnownFunctions_ForeColor = value
            End Set
        End Property
        Private m_Document_Syntax_KnownFunctions_BackColor As String
        Public Property Document_Syntax_KnownFunctions_BackColor As String
            Get
                Return m_Document_Syntax_KnownFunctions_BackColor
            End Get
            Set(value As String)
                m_Document_Syntax_KnownFunctions_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' Same four-field pattern as the known-function group: a switch, a style, a fore colour
        ''' and a back colour, all stored without validation.
        ''' </summary>
        Private m_Document_Syntax_UnKnownFunctions_IsUsed As Boolean
        Public Property Document_Syntax_UnKnownFunctions_IsUsed As Boolean
            Get
                Return m_Document_Syntax_UnKnownFunctions_IsUsed
            End Get
            Set(value As Boolean)
                m_Document_Syntax_UnKnownFunctions_IsUsed = value
            End Set
        End Property
        Private m_Document_Syntax_UnKnownFunctions_FontStyle As String
        Public Property Document_Syntax_UnKnownFunctions_FontStyle As String
            Get
                Return m_Document_Syntax_UnKnownFunctions_FontStyle
            End Get
            Set(value As String)
                m_Document_Syntax_UnKnownFunctions_FontStyle = value
            End Set
        End Property
        Private m_Document_Syntax_UnKnownFunctions_ForeColor As String
        Public Property Document_Syntax_UnKnownFunctions_ForeColor As String
            Get
                Return m_Document_Syntax_UnKnownFunctions_ForeColor
            End Get
            Set(value As String)
                m_Document_Syntax_UnKnownFunctions_ForeColor = value
            End Set
        End Property
        Private m_Document_Syntax_UnKnownFunctions_BackColor As String
        Public Property Document_Syntax_UnKnownFunctions_BackColor As String
            Get
                Return m_Document_Syntax_UnKnownFunctions_BackColor
            End Get
            Set(value As String)
                m_Document_Syntax_UnKnownFunctions_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' The comment category follows the same pattern, and also starts switched off with no
        ''' colours set.
        ''' </summary>
        Private m_Document_Syntax_Comments_IsUsed As Boolean
        Public Property Document_Syntax_Comments_IsUsed As Boolean
            Get
                Return m_Document_Syntax_Comments_IsUsed
            End Get
            Set(value As Boolean)
                m_Document_Syntax_Comments_IsUsed = value
            End Set
        End Property
        Private m_Document_Syntax_Comments_FontStyle As String
        Public Property Document_Syntax_Comments_FontStyle As String
            Get
                Return m_Document_Syntax_Comments_FontStyle
            End Get
            Set(value As String)
                m_Document_Syntax_Comments_FontStyle = value
            End Set
        End Property
        Private m_Document_Syntax_Comments_ForeColor As String
        Public Property Document_Syntax_Comments_ForeColor As String
            Get
                Return m_Document_Syntax_Comments_ForeColor
            End Get
            Set(value As String)
                m_Document_Syntax_Comments_ForeColor = value
            End Set
        End Property
        Private m_Document_Syntax_Comments_BackColor As String
        Public Property Document_Syntax_Comments_BackColor As String
            Get
                Return m_Document_Syntax_Comments_BackColor
            End Get
            Set(value As String)
                m_Document_Syntax_Comments_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' String literals get the same switch/style/colour quartet, all defaulting to False or
        ''' Nothing.
        ''' </summary>
        Private m_Document_Syntax_Strings_IsUsed As Boolean
        Public Property Document_Syntax_Strings_IsUsed As Boolean
            Get
                Return m_Document_Syntax_Strings_IsUsed
            End Get
            Set(value As Boolean)
                m_Document_Syntax_Strings_IsUsed = value
            End Set
        End Property
        Private m_Document_Syntax_Strings_FontStyle As String
        Public Property Document_Syntax_Strings_FontStyle As String
            Get
                Return m_Document_Syntax_Strings_FontStyle
            End Get
            Set(value As String)
                m_Document_Syntax_Strings_FontStyle = value
            End Set
        End Property
        Private m_Document_Syntax_Strings_ForeColor As String
        Public Property Document_Syntax_Strings_ForeColor As String
            Get
                Return m_Document_Syntax_Strings_ForeColor
            End Get
            Set(value As String)
                m_Document_Syntax_Strings_ForeColor = value
            End Set
        End Property
        Private m_Document_Syntax_Strings_BackColor As String
        Public Property Document_Syntax_Strings_BackColor As String
            Get
                Return m_Document_Syntax_Strings_BackColor
            End Get
            Set(value As String)
                m_Document_Syntax_Strings_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' Argument highlighting uses the same quartet, likewise unset in a fresh instance.
        ''' </summary>
        Private m_Document_Syntax_Arguments_IsUsed As Boolean
        Public Property Document_Syntax_Arguments_IsUsed As Boolean
            Get
                Return m_Document_Syntax_Arguments_IsUsed
            End Get
            Set(value As Boolean)
                m_Document_Syntax_Arguments_IsUsed = value
            End Set
        End Property
        Private m_Document_Syntax_Arguments_FontStyle As String
        Public Property Document_Syntax_Arguments_FontStyle As String
            Get
                Return m_Document_Syntax_Arguments_FontStyle
            End Get
            Set(value As String)
                m_Document_Syntax_Arguments_FontStyle = value
            End Set
        End Property
        Private m_Document_Syntax_Arguments_ForeColor As String
        Public Property Document_Syntax_Arguments_ForeColor As String
            Get
                Return m_Document_Syntax_Arguments_ForeColor
            End Get
            Set(value As String)
                m_Document_Syntax_Arguments_ForeColor = value
            End Set
        End Property
        Private m_Document_Syntax_Arguments_BackColor As String
        Public Property Document_Syntax_Arguments_BackColor As String
            Get
                Return m_Document_Syntax_Arguments_BackColor
            End Get
            Set(value As String)
                m_Document_Syntax_Arguments_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' The Basic category closes the Document_ group and follows the same pattern.
        ''' </summary>
        Private m_Document_Syntax_Basic_IsUsed As Boolean
        Public Property Document_Syntax_Basic_IsUsed As Boolean
            Get
                Return m_Document_Syntax_Basic_IsUsed
            End Get
            Set(value As Boolean)
                m_Document_Syntax_Basic_IsUsed = value
            End Set
        End Property
        Private m_Document_Syntax_Basic_FontStyle As String
        Public Property Document_Syntax_Basic_FontStyle As String
            Get
                Return m_Document_Syntax_Basic_FontStyle
            End Get
            Set(value As String)
                m_Document_Syntax_Basic_FontStyle = value
            End Set
        End Property
        Private m_Document_Syntax_Basic_ForeColor As String
        Public Property Document_Syntax_Basic_ForeColor As String
            Get
                Return m_Document_Syntax_Basic_ForeColor
            End Get
            Set(value As String)
                m_Document_Syntax_Basic_ForeColor = value
            End Set
        End Property
        Private m_Document_Syntax_Basic_BackColor As String
        Public Property Document_Syntax_Basic_BackColor As String
            Get
                Return m_Document_Syntax_Basic_BackColor
            End Get
            Set(value As String)
                m_Document_Syntax_Basic_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' Standalone switch with no style fields, False by default.
        ''' </summary>
        Private m_Document_AutoCompletion_IsUsed As Boolean
        Public Property Document_AutoCompletion_IsUsed As Boolean
            Get
                Return m_Document_AutoCompletion_IsUsed
            End Get
            Set(value As Boolean)
                m_Document_AutoCompletion_IsUsed = value
            End Set
        End Property

        ''' <summary>
        ''' Standalone switch for the document area, False by default. The console has its own
        ''' matching switch further down.
        ''' </summary>
        Private m_Document_Intelisence_IsUsed As Boolean
        Public Property Document_Intelisence_IsUsed As Boolean
            Get
                Return m_Document_Intelisence_IsUsed
            End Get
            Set(value As Boolean)
                m_Document_Intelisence_IsUsed = value
            End Set
        End Property

        ''' <summary>
        ''' The console group starts here. Unlike the Document_ group, its master switch defaults to
        ''' False and its colours to Nothing.
        ''' </summary>
        Private m_Console_Syntax_IsUsed As Boolean
        Public Property Console_Syntax_IsUsed As Boolean
            Get
                Return m_Console_Syntax_IsUsed
            End Get
            Set(value As Boolean)
                m_Console_Syntax_IsUsed = value
            End Set
        End Property
        ''' <summary>
        ''' No default colour, in contrast to Document_Syntax_ForeColor, which starts as black.
        ''' </summary>
        Private m_Console_Syntax_ForeColor As String
        Public Property Console_Syntax_ForeColor As String
            Get
                Return m_Console_Syntax_ForeColor
            End Get
            Set(value As String)
                m_Console_Syntax_ForeColor = value
            End Set
        End Property
        Private m_Console_Syntax_BackColor As String
        Public Property Console_Syntax_BackColor As String
            Get
                Return m_Console_Syntax_BackColor
            End Get
            Set(value As String)
                m_Console_Syntax_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' The Console_ categories mirror the Document_ ones one for one, with the same field types
        ''' and the same lack of defaults.
        ''' </summary>
        Private m_Console_Syntax_KnownFunctions_IsUsed As Boolean
        Public Property Console_Syntax_KnownFunctions_IsUsed As Boolean
            Get
                Return m_Console_Syntax_KnownFunctions_IsUsed
            End Get
            Set(value As Boolean)
                m_Console_Syntax_KnownFunctions_IsUsed = value
            End Set
        End Property
        Private m_Console_Syntax_KnownFunctions_FontStyle As String
        Public Property Console_Syntax_KnownFunctions_FontStyle As String
            Get
                Return m_Console_Syntax_KnownFunctions_FontStyle
            End Get
            Set(value As String)
                m_Console_Syntax_KnownFunctions_FontStyle = value
            End Set
        End Property
        Private m_Console_Syntax_KnownFunctions_ForeColor As String
        Public Property Console_Syntax_KnownFunctions_ForeColor As String
            Get
                Return m_Console_Syntax_KnownFunctions_ForeColor
            End Get
            Set(value As String)
                m_Console_Syntax_KnownFunctions_ForeColor = value
            End Set
        End Property
        Private m_Console_Syntax_KnownFunctions_BackColor As String
        Public Property Console_Syntax_KnownFunctions_BackColor As String
            Get
                Return m_Console_Syntax_KnownFunctions_BackColor
            End Get
            Set(value As String)
                m_Console_Syntax_KnownFunctions_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as the known-function group above, for unknown functions in the console.
        ''' </summary>
        Private m_Console_Syntax_UnKnownFunctions_IsUsed As Boolean
        Public Property Console_Syntax_UnKnownFunctions_IsUsed As Boolean
            Get
                Return m_Console_Syntax_UnKnownFunctions_IsUsed
            End Get
            Set(value As Boolean)
                m_Console_Syntax_UnKnownFunctions_IsUsed = value
            End Set
        End Property
        Private m_Console_Syntax_UnKnownFunctions_FontStyle As String
        Public Property Console_Syntax_UnKnownFunctions_FontStyle As String
            Get
                Return m_Console_Syntax_UnKnownFunctions_FontStyle
            End Get
            Set(value As String)
                m_Console_Syntax_UnKnownFunctions_FontStyle = value
            End Set
        End Property
        Private m_Console_Syntax_UnKnownFunctions_ForeColor As String
        Public Property Console_Syntax_UnKnownFunctions_ForeColor As String
            Get
                Return m_Console_Syntax_UnKnownFunctions_ForeColor
            End Get
            Set(value As String)
                m_Console_Syntax_UnKnownFunctions_ForeColor = value
            End Set
        End Property
        Private m_Console_Syntax_UnKnownFunctions_BackColor As String
        Public Property Console_Syntax_UnKnownFunctions_BackColor As String
            Get
                Return m_Console_Syntax_UnKnownFunctions_BackColor
            End Get
            Set(value As String)
                m_Console_Syntax_UnKnownFunctions_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' Console comment styling follows the same four-field pattern.
        ''' </summary>
        Private m_Console_Syntax_Comments_IsUsed As Boolean
        Public Property Console_Syntax_Comments_IsUsed As Boolean
            Get
                Return m_Console_Syntax_Comments_IsUsed
            End Get
            Set(value As Boolean)
                m_Console_Syntax_Comments_IsUsed = value
            End Set
        End Property
        Private m_Console_Syntax_Comments_FontStyle As String
        Public Property Console_Syntax_Comments_FontStyle As String
            Get
                Return m_Console_Syntax_Comments_FontStyle
            End Get
            Set(value As String)
                m_Console_Syntax_Comments_FontStyle = value
            End Set
        End Property
        Private m_Console_Syntax_Comments_ForeColor As String
        Public Property Console_Syntax_Comments_ForeColor As String
            Get
                Return m_Console_Syntax_Comments_ForeColor
            End Get
            Set(value As String)
                m_Console_Syntax_Comments_ForeColor = value
            End Set
        End Property
        Private m_Console_Syntax_Comments_BackColor As String
        Public Property Console_Syntax_Comments_BackColor As String
            Get
                Return m_Console_Syntax_Comments_BackColor
            End Get
            Set(value As String)
                m_Console_Syntax_Comments_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' Console string styling follows the same four-field pattern.
        ''' </summary>
        Private m_Console_Syntax_Strings_IsUsed As Boolean
        Public Property Console_Syntax_Strings_IsUsed As Boolean
            Get
                Return m_Console_Syntax_Strings_IsUsed
            End Get
            Set(value As Boolean)
                m_Console_Syntax_Strings_IsUsed = value
            End Set
        End Property
        Private m_Console_Syntax_Strings_FontStyle As String
        Public Property Console_Syntax_Strings_FontStyle As String
            Get
                Return m_Console_Syntax_Strings_FontStyle
            End Get
            Set(value As String)
                m_Console_Syntax_Strings_FontStyle = value
            End Set
        End Property
        Private m_Console_Syntax_Strings_ForeColor As String
        Public Property Console_Syntax_Strings_ForeColor As String
            Get
                Return m_Console_Syntax_Strings_ForeColor
            End Get
            Set(value As String)
                m_Console_Syntax_Strings_ForeColor = value
            End Set
        End Property
        Private m_Console_Syntax_Strings_BackColor As String
        Public Property Console_Syntax_Strings_BackColor As String
            Get
                Return m_Console_Syntax_Strings_BackColor
            End Get
            Set(value As String)
                m_Console_Syntax_Strings_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' Console argument styling follows the same four-field pattern.
        ''' </summary>
        Private m_Console_Syntax_Arguments_IsUsed As Boolean
        Public Property Console_Syntax_Arguments_IsUsed As Boolean
            Get
                Return m_Console_Syntax_Arguments_IsUsed
            End Get
            Set(value As Boolean)
                m_Console_Syntax_Arguments_IsUsed = value
            End Set
        End Property
        Private m_Console_Syntax_Arguments_FontStyle As String
        Public Property Console_Syntax_Arguments_FontStyle As String
            Get
                Return m_Console_Syntax_Arguments_FontStyle
            End Get
            Set(value As String)
                m_Console_Syntax_Arguments_FontStyle = value
            End Set
        End Property
        Private m_Console_Syntax_Arguments_ForeColor As String
        Public Property Console_Syntax_Arguments_ForeColor As String
            Get
                Return m_Console_Syntax_Arguments_ForeColor
            End Get
            Set(value As String)
                m_Console_Syntax_Arguments_ForeColor = value
            End Set
        End Property
        Private m_Console_Syntax_Arguments_BackColor As String
        Public Property Console_Syntax_Arguments_BackColor As String
            Get
                Return m_Console_Syntax_Arguments_BackColor
            End Get
            Set(value As String)
                m_Console_Syntax_Arguments_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' Console Basic styling follows the same four-field pattern.
        ''' </summary>
        Private m_Console_Syntax_Basic_IsUsed As Boolean
        Public Property Console_Syntax_Basic_IsUsed As Boolean
            Get
                Return m_Console_Syntax_Basic_IsUsed
            End Get
            Set(value As Boolean)
                m_Console_Syntax_Basic_IsUsed = value
            End Set
        End Property
        Private m_Console_Syntax_Basic_FontStyle As String
        Public Property Console_Syntax_Basic_FontStyle As String
            Get
                Return m_Console_Syntax_Basic_FontStyle
            End Get
            Set(value As String)
                m_Console_Syntax_Basic_FontStyle = value
            End Set
        End Property
        Private m_Console_Syntax_Basic_ForeColor As String
        Public Property Console_Syntax_Basic_ForeColor As String
            Get
                Return m_Console_Syntax_Basic_ForeColor
            End Get
            Set(value As String)
                m_Console_Syntax_Basic_ForeColor = value
            End Set
        End Property
        Private m_Console_Syntax_Basic_BackColor As String
        Public Property Console_Syntax_Basic_BackColor As String
            Get
                Return m_Console_Syntax_Basic_BackColor
            End Get
            Set(value As String)
                m_Console_Syntax_Basic_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' The Output category exists only in the Console_ group; the Document_ group has no
        ''' equivalent.
        ''' </summary>
        Private m_Console_Syntax_Output_IsUsed As Boolean
        Public Property Console_Syntax_Output_IsUsed As Boolean
            Get
                Return m_Console_Syntax_Output_IsUsed
            End Get
            Set(value As Boolean)
                m_Console_Syntax_Output_IsUsed = value
            End Set
        End Property
        Private m_Console_Syntax_Output_FontStyle As String
        Public Property Console_Syntax_Output_FontStyle As String
            Get
                Return m_Console_Syntax_Output_FontStyle
            End Get
            Set(value As String)
                m_Console_Syntax_Output_FontStyle = value
            End Set
        End Property
        Private m_Console_Syntax_Output_ForeColor As String
        Public Property Console_Syntax_Output_ForeColor As String
            Get
                Return m_Console_Syntax_Output_ForeColor
            End Get
            Set(value As String)
                m_Console_Syntax_Output_ForeColor = value
            End Set
        End Property
        Private m_Console_Syntax_Output_BackColor As String
        Public Property Console_Syntax_Output_BackColor As String
            Get
                Return m_Console_Syntax_Output_BackColor
            End Get
            Set(value As String)
                m_Console_Syntax_Output_BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' Console counterpart of Document_Intelisence_IsUsed, False by default.
        ''' </summary>
        Private m_Console_Intelisence_IsUsed As Boolean
        Public Property Console_Intelisence_IsUsed As Boolean
            Get
                Return m_Console_Intelisence_IsUsed
            End Get
            Set(value As Boolean)
                m_Console_Intelisence_IsUsed = value
            End Set
        End Property

        ''' <summary>
        ''' Returns an independent copy, suitable for editing without touching the original.
        ''' </summary>
        Public Function Clone() As FasteR_Settings

            ' MemberwiseClone makes a shallow copy. Every field in this class is a Boolean or a
            ' String, and strings are immutable, so the copy shares no mutable state with the
            ' original. MemberwiseClone returns Object; the conversion to FasteR_Settings here is
            ' implicit.
            Return Me.MemberwiseClone

        End Function


    End Class

#End Region

#Region "Log"
    ''' <summary>
    ''' One log entry: a message and its time, both kept as text.
    ''' </summary>
    <Serializable()> Public Class Log
        Private m_Text As String = ""
        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = value
            End Set
        End Property
        ''' <summary>
        ''' The time is a string, not a DateTime, so whatever format the caller passes is stored
        ''' verbatim and is never parsed or checked.
        ''' </summary>
        Private m_Time As String = ""
        Public Property Time() As String
            Get
                Return m_Time
            End Get
            Set(ByVal value As String)
                m_Time = value
            End Set
        End Property

        ''' <summary>
        ''' The constructor shown requires both values up front; Nothing is stored as given,
        ''' replacing the "" initializers.
        ''' </summary>
        Public Sub New(Text As String, Time As String)
            m_Text = Text
            m_Time = Time
        End Sub
    End Class
#End Region
    <Serializable()> Partial Public Class Plot
        ''' <summary>
        ''' The constructor takes Name because RCode uses it as the R variable the plot is assigned
        ''' to, and as part of the map cache variable bg_&lt;Name&gt;_Map.
        ''' </summary>
        Public Sub New(Name As String)
            m_Name = Name
        End Sub
        ''' <summary>
        ''' The setter has no side effect. After a rename, the next RCode assigns to the new
        ''' variable and looks up bg_&lt;newName&gt;_Map.
        ''' </summary>
        Private m_Name As String
        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
            End Set
        End Property
        ''' <summary>
        ''' A constant label returned for every plot instance, whatever its Name.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "Plot"
            End Get
        End Property
        ''' <summary>
        ''' A WPF pack URI into the Norvetix assembly's resources, the same for every plot.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Controls/images/NewPlot_16_2.png"
            End Get
        End Property

        ''' <summary>
        ''' The plot's layers in drawing order. The items are used late-bound: RCode reads IsEnabled
        ''' and RCode from each one, and the IsInteractive setter reads aes. An item lacking
        ''' IsEnabled or RCode fails at run time when RCode is built.
        ''' </summary>
        Private m_Objects As New List(Of Object)
        Public Property Objects As List(Of Object)
            Get
                Return m_Objects
            End Get
            Set(value As List(Of Object))
                m_Objects = value
            End Set
        End Property

        ''' <summary>
        ''' An R condition, without the surrounding subset call. It is used only through DataFinal,
        ''' and only when Data is not empty.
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

        ''' <summary>
        ''' An R expression naming the data. It goes verbatim into data= and into the subset call.
        ''' </summary>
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
        ''' The data expression actually written into the plot: the raw Data, or Data wrapped in
        ''' subset when a filter is set.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                ' VB's string equality treats Nothing as equal to "", so a filter set to Nothing
                ' also returns the unfiltered data.
                If DataFilter = "" Then
                    Return m_Data
                Else
                    ' CRLF pairs in the filter become spaces, so a multi-line filter stays on one
                    ' line. Example: Data "d" and filter "cyl == 4 &" CRLF "hp > 100" give
                    ' subset(d, cyl == 4 & hp > 100).
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                End If

            End Get
        End Property

        ''' <summary>
        ''' x, y, Alpha, Colour, Fill, Size and Group are pasted into aes() unquoted, so each holds
        ''' an R expression or column name. For example, Colour "factor(cyl)" becomes
        ''' colour=factor(cyl).
        ''' </summary>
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

        Private m_Alpha As String = ""
        Public Property Alpha As String
            Get
                Return m_Alpha
            End Get
            Set(value As String)
                m_Alpha = value
            End Set
        End Property

        Private m_Colour As String = ""
        Public Property Colour As String
            Get
                Return m_Colour
            End Get
            Set(value As String)
                m_Colour = value
            End Set
        End Property

        Private m_Fill As String = ""
        Public Property Fill As String
            Get
                Return m_Fill
            End Get
            Set(value As String)
                m_Fill = value
            End Set
        End Property

        ''' <summary>
        ''' This is the size aesthetic mapping written into aes(). It is separate from the numeric
        ''' Size_Width and Size_Heigth values below.
        ''' </summary>
        Private m_Size As String = ""
        Public Property Size As String
            Get
                Return m_Size
            End Get
            Set(value As String)
                m_Size = value
            End Set
        End Property

        ''' <summary>
        ''' Empty by default, like the other aesthetic strings. An empty aesthetic is left out of
        ''' aes() entirely rather than written empty.
        ''' </summary>
        Private m_Group As String = ""
        Public Property Group As String
            Get
                Return m_Group
            End Get
            Set(value As String)
                m_Group = value
            End Set
        End Property

        Private m_IsSized As Boolean = False
        Public Property IsSized As Boolean
            Get
                Return m_IsSized
            End Get
            Set(value As Boolean)
                m_IsSized = value
            End Set
        End Property
        Private m_SizeUnit As String = "px"
        Public Property SizeUnit As String
            Get
                Return m_SizeUnit
            End Get
            Set(value As String)
                m_SizeUnit = value
            End Set
        End Property
        Private m_Size_Witdh As Double
        Public Property Size_Width As Double
            Get
                Return m_Size_Witdh
            End Get
            Set(value As Double)
                m_Size_Witdh = value
            End Set
        End Property
        Private m_Size_Heigth As Double
        Public Property Size_Heigth As Double
            Get
                Return m_Size_Heigth
            End Get
            Set(value As Double)
                m_Size_Heigth = value
            End Set
        End Property

#Region "Background Map"
        ''' <summary>
        ''' Unlike the map properties that follow, this setter sends nothing to R. Switching the map
        ''' on or off changes only which branch RCode takes.
        ''' </summary>
        Private m_IsBackgroundMap As Boolean = False
        Public Property IsBackgroundMap As Boolean
            Get
                Return m_IsBackgroundMap
            End Get
            Set(value As Boolean)
                m_IsBackgroundMap = value
            End Set
        End Property

        ''' <summary>
        ''' Only the values "Lat / Long" and "Bounding Box" are recognised by MapArguments. Any
        ''' other value, including this default, makes it use LocationAdress.
        ''' </summary>
        Private m_LocationDefinition As String = "Location / Adress"
        Public Property LocationDefinition As String
            Get
                Return m_LocationDefinition
            End Get
            Set(value As String)
                m_LocationDefinition = value
                ' Each map setter stores the value and then sends R text that removes that plot's
                ' cached map. For Name "p1" the text is if(exists("bg_p1_Map")) rm(bg_p1_Map)
                ' followed by a newline. This happens on every assignment, even when the value is
                ' unchanged.
                Functions.StreamInput("if(exists(""bg_" & Name & "_Map"")) rm(bg_" & Name & "_Map)" & vbNewLine)
            End Set
        End Property

        ''' <summary>
        ''' Written as a quoted location string when neither coordinate mode is chosen. It is
        ''' inserted between double quotes as given.
        ''' </summary>
        Private m_LocationAdress As String = ""
        Public Property LocationAdress As String
            Get
                Return m_LocationAdress
            End Get
            Set(value As String)
                m_LocationAdress = value
                Functions.StreamInput("if(exists(""bg_" & Name & "_Map"")) rm(bg_" & Name & "_Map)" & vbNewLine)
            End Set
        End Property

        ''' <summary>
        ''' Lat is the centre latitude in "Lat / Long" mode and the bottom edge in "Bounding Box"
        ''' mode.
        ''' </summary>
        Private m_Lat As Double
        Public Property Lat As Double
            Get
                Return m_Lat
            End Get
            Set(value As Double)
                m_Lat = value
                Functions.StreamInput("if(exists(""bg_" & Name & "_Map"")) rm(bg_" & Name & "_Map)" & vbNewLine)
            End Set
        End Property

        ''' <summary>
        ''' Lat2 is used only in "Bounding Box" mode, as the top edge.
        ''' </summary>
        Private m_Lat2 As Double
        Public Property Lat2 As Double
            Get
                Return m_Lat2
            End Get
            Set(value As Double)
                m_Lat2 = value
                Functions.StreamInput("if(exists(""bg_" & Name & "_Map"")) rm(bg_" & Name & "_Map)" & vbNewLine)
            End Set
        End Property

        ''' <summary>
        ''' Lon is the centre longitude in "Lat / Long" mode and the left edge in "Bounding Box"
        ''' mode.
        ''' </summary>
        Private m_Lon As Double
        Public Property Lon As Double
            Get
                Return m_Lon
            End Get
            Set(value As Double)
                m_Lon = value
                Functions.StreamInput("if(exists(""bg_" & Name & "_Map"")) rm(bg_" & Name & "_Map)" & vbNewLine)
            End Set
        End Property

        ''' <summary>
        ''' Lon2 is used only in "Bounding Box" mode, as the right edge.
        ''' </summary>
        Private m_Lon2 As Double
        Public Property Lon2 As Double
            Get
                Return m_Lon2
            End Get
            Set(value As Double)
                m_Lon2 = value
                Functions.StreamInput("if(exists(""bg_" & Name & "_Map"")) rm(bg_" & Name & "_Map)" & vbNewLine)
            End Set
        End Property

        ''' <summary>
        ''' The text before the first space becomes the source argument and the rest becomes
        ''' maptype. This default therefore yields source="google", maptype="satellite".
        ''' </summary>
        Private m_MapType As String = "google satellite"
        Public Property MapType As String
            Get
                Return m_MapType
            End Get
            Set(value As String)
                m_MapType = value
                Functions.StreamInput("if(exists(""bg_" & Name & "_Map"")) rm(bg_" & Name & "_Map)" & vbNewLine)
            End Set
        End Property

        ''' <summary>
        ''' While this is True, which is the default, MapArguments leaves zoom out and Zoom has no
        ''' effect on the generated code.
        ''' </summary>
        Private m_AutoZoom As Boolean = True
        Public Property AutoZoom As Boolean
            Get
                Return m_AutoZoom
            End Get
            Set(value As Boolean)
                m_AutoZoom = value
                Functions.StreamInput("if(exists(""bg_" & Name & "_Map"")) rm(bg_" & Name & "_Map)" & vbNewLine)
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 6. Its setter clears the cached map even while AutoZoom is on, although the
        ''' value is then not written.
        ''' </summary>
        Private m_Zoom As Integer = 6
        Public Property Zoom As Integer
            Get
                Return m_Zoom
            End Get
            Set(value As Integer)
                m_Zoom = value
                Functions.StreamInput("if(exists(""bg_" & Name & "_Map"")) rm(bg_" & Name & "_Map)" & vbNewLine)
            End Set
        End Property

        ''' <summary>
        ''' When True, MapArguments appends color="bw" to the get_map arguments.
        ''' </summary>
        Private m_bwColor As Boolean = False
        Public Property bwColor As Boolean
            Get
                Return m_bwColor
            End Get
            Set(value As Boolean)
                m_bwColor = value
                Functions.StreamInput("if(exists(""bg_" & Name & "_Map"")) rm(bg_" & Name & "_Map)" & vbNewLine)
            End Set
        End Property
#End Region

#Region "Interactive"
        ''' <summary>
        ''' Switches the text, frame and ids aesthetics into RCode, and tells each layer to update
        ''' the visibility of its aesthetics.
        ''' </summary>
        Private m_IsInteractive As Boolean = False
        Public Property IsInteractive As Boolean
            Get
                Return m_IsInteractive
            End Get
            Set(value As Boolean)
                ' The field is assigned before the loop, so anything the layers read back from
                ' this plot during SetAESVisibility already sees the new value.
                m_IsInteractive = value
                For c As Integer = 0 To Objects.Count - 1
                    ' GetProperty looks for a public property named exactly "aes" and returns
                    ' Nothing when there is none, so layers without it are skipped instead of
                    ' failing.
                    If Not IsNothing(Objects(c).GetType.GetProperty("aes")) Then
                        ' Objects is typed As Object, so both aes and SetAESVisibility are
                        ' resolved at run time through late binding.
                        Objects(c).aes.SetAESVisibility()
                    End If
                Next

            End Set
        End Property

        ''' <summary>
        ''' iText, iFrame and iIds are written into aes only while IsInteractive is True. For
        ''' example, iFrame "year" adds frame=year; the stored value is kept when the plot is not
        ''' interactive.
        ''' </summary>
        Private m_iText As String = ""
        Public Property iText As String
            Get
                Return m_iText
            End Get
            Set(value As String)
                m_iText = value
            End Set
        End Property
        Private m_iFrame As String = ""
        Public Property iFrame As String
            Get
                Return m_iFrame
            End Get
            Set(value As String)
                m_iFrame = value
            End Set
        End Property
        Private m_iIds As String = ""
        Public Property iIds As String
            Get
                Return m_iIds
            End Get
            Set(value As String)
                m_iIds = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike the neighbouring strings, this has no initializer and starts as Nothing.
        ''' </summary>
        Private m_tooltip As String
        Public Property tooltip As String
            Get
                Return m_tooltip
            End Get
            Set(value As String)
                m_tooltip = value
            End Set
        End Property
        Private m_dynamicTicks As Boolean = False
        Public Property dynamicTicks As Boolean
            Get
                Return m_dynamicTicks
            End Get
            Set(value As Boolean)
                m_dynamicTicks = value
            End Set
        End Property

#Region "Options"
        ''' <summary>
        ''' The integer literal 500 is implicitly converted to the string "500" when the field is
        ''' initialised; opts_transition gets the same treatment.
        ''' </summary>
        Private m_opts_frame As String = 500
        Public Property opts_frame As String
            Get
                Return m_opts_frame
            End Get
            Set(value As String)
                m_opts_frame = value
            End Set
        End Property
        Private m_opts_transition As String = 500
        Public Property opts_transition As String
            Get
                Return m_opts_transition
            End Get
            Set(value As String)
                m_opts_transition = value
            End Set
        End Property
        ''' <summary>
        ''' These options are only stored here; RCode does not write any opts_ value into the
        ''' generated code.
        ''' </summary>
        Private m_opts_easing As String = "linear"
        Public Property opts_easing As String
            Get
                Return m_opts_easing
            End Get
            Set(value As String)
                m_opts_easing = value
            End Set
        End Property
        Private m_opts_redraw As Boolean = True
        Public Property opts_redraw As Boolean
            Get
                Return m_opts_redraw
            End Get
            Set(value As Boolean)
                m_opts_redraw = value
            End Set
        End Property
        Private m_opts_mode As String = "immediate"
        Public Property opts_mode As String
            Get
                Return m_opts_mode
            End Get
            Set(value As String)
                m_opts_mode = value
            End Set
        End Property
#End Region

#End Region

        ''' <summary>
        ''' The plot's R code: Name assigned a ggplot of DataFinal with the plot-level aesthetics,
        ''' then the RCode of every enabled object in list order. Each object's code ends in " + "
        ''' and a line break; the last one is cut, so the text is one complete assignment and
        ''' nothing is printed (the callers print, or pass Name to ggplotly). Example: Name "p1",
        ''' Data "d", x "wt", y "mpg" and one point layer give
        ''' p1 &lt;- ggplot(data=d, aes(x=wt, y=mpg)) + CRLF geom_point(...).
        ''' With IsBackgroundMap the plot is drawn on a map fetched once into bg_&lt;Name&gt;_Map;
        ''' the map setters above remove that variable, so the next run fetches it anew.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' The order of the checks fixes the argument order inside aes(): x, y, alpha,
                ' colour, fill, size, group, then the interactive ones.
                Dim aesStr As String = ""
                If x <> "" Then aesStr &= "x=" & x & ", "
                If y <> "" Then aesStr &= "y=" & y & ", "
                If Alpha <> "" Then aesStr &= "alpha=" & Alpha & ", "
                If Colour <> "" Then aesStr &= "colour=" & Colour & ", "
                If Fill <> "" Then aesStr &= "fill=" & Fill & ", "
                If Size <> "" Then aesStr &= "size=" & Size & ", "
                If Group <> "" Then aesStr &= "group=" & Group & ", "
                ' text, frame and ids are read only by plotly, so they are written only for an
                ' interactive plot.
                If IsInteractive Then
                    If iText <> "" Then aesStr &= "text=" & iText & ", "
                    If iFrame <> "" Then aesStr &= "frame=" & iFrame & ", "
                    If iIds <> "" Then aesStr &= "ids=" & iIds & ", "
                End If
                ' Drops the separator left by the last argument. With x "wt" alone, "x=wt, "
                ' becomes "x=wt"; with no aesthetics set, the result is "aes()".
                If aesStr.EndsWith(", ") Then aesStr = aesStr.Substring(0, aesStr.Length - 2)

                ' Even an empty aes() is always written, so the base call is at least
                ' ggplot(aes()).
                Dim base As String = "ggplot("
                ' With Data empty, the data argument is left out, and with it DataFilter, which
                ' reaches the code only through DataFinal.
                If Data <> "" Then base &= "data=" & DataFinal & ", "
                base &= "aes(" & aesStr & "))"

                ' code collects the map fetch line, if any, then the assignment head, then each
                ' layer's text.
                Dim code As String = ""
                If IsBackgroundMap Then
                    ' Example: Name "p1" gives the line if(!exists("bg_p1_Map")) bg_p1_Map <-
                    ' ggmap::get_map(...) and then p1 <- ggmap::ggmap(bg_p1_Map,
                    ' base_layer=ggplot(...)) + .
                    Dim mapName As String = "bg_" & Name & "_Map"
                    code &= "if(!exists(""" & mapName & """)) " & mapName & " <- ggmap::get_map(" & MapArguments() & ")" & vbCrLf
                    ' ggmap draws the map; base_layer keeps the plot's data and aesthetics for
                    ' the layers.
                    code &= Name & " <- ggmap::ggmap(" & mapName
                    ' Without Data no base_layer is passed, so in map mode the plot-level
                    ' aesthetics built above are not used at all.
                    If Data <> "" Then code &= ", base_layer=" & base
                    code &= ") + " & vbCrLf
                Else
                    ' Example: p1 <- ggplot(data=d, aes(x=wt, y=mpg)) + , followed by a line break
                    ' ready for the first layer.
                    code &= Name & " <- " & base & " + " & vbCrLf
                End If

                For Each obj In Objects
                    ' Disabled layers add nothing, so they leave no stray separator. The list
                    ' order decides the layer order in the R expression.
                    If obj.IsEnabled Then code &= obj.RCode
                Next

                ' Cuts the " + " and line break after the last piece.
                code = code.TrimEnd()
                ' Only one trailing "+" is cut. With no enabled layers, "p1 <- ggplot(aes()) + "
                ' plus CRLF trims to "...+", and the cut gives p1 <- ggplot(aes()).
                If code.EndsWith("+") Then code = code.Substring(0, code.Length - 1).TrimEnd()
                ' The result holds no trailing separator or line break, so a caller can append
                ' more R text directly after it.
                Return code
            End Get
        End Property

        ''' <summary>
        ''' Arguments of ggmap::get_map. LocationDefinition picks the location: an address, a
        ''' centre c(lon, lat), or a box whose corners are (Lon, Lat) bottom left and (Lon2, Lat2)
        ''' top right, as win_OnlineMap returns them. MapType is "source maptype", e.g. "stamen
        ''' toner", or "open street map". Zoom is written only when AutoZoom is off.
        ''' </summary>
        Private Function MapArguments() As String
            ' The arguments are built as "name=value, " pieces in the order location, zoom, source
            ' and maptype, then color. The trailing separator is removed at the end.
            Dim a As String = ""
            ' The comparisons are exact and case-sensitive, so the strings must match these labels
            ' character for character.
            If LocationDefinition = "Lat / Long" Then
                ' Double.ToString follows the current culture. In a culture that uses a decimal
                ' comma, 8.5 prints as "8,5", and the replacement turns it back into the R literal
                ' 8.5.
                a &= "location=c(lon=" & Lon.ToString.Replace(",", ".") & ", lat=" & Lat.ToString.Replace(",", ".") & "), "
            ElseIf LocationDefinition = "Bounding Box" Then
                a &= "location=c(left=" & Lon.ToString.Replace(",", ".") & ", bottom=" & Lat.ToString.Replace(",", ".") &
                    ", right=" & Lon2.ToString.Replace(",", ".") & ", top=" & Lat2.ToString.Replace(",", ".") & "), "
            Else
                ' Every other LocationDefinition value falls through to here. An empty
                ' LocationAdress still produces a location argument, with nothing between the
                ' quotes.
                a &= "location=""" & LocationAdress & """, "
            End If
            ' The integer Zoom is concatenated through implicit conversion; with AutoZoom off and
            ' the default, this writes zoom=6.
            If Not AutoZoom Then a &= "zoom=" & Zoom & ", "
            ' This exact value is mapped to the short source name "osm", with no maptype argument.
            If MapType = "open street map" Then
                a &= "source=""osm"", "
            ElseIf MapType.Contains(" ") Then
                ' The string is split at its first space only: "stamen toner lite" gives
                ' source="stamen", maptype="toner lite". A MapType with no space adds neither
                ' argument.
                a &= "source=""" & MapType.Substring(0, MapType.IndexOf(" ")) & """, maptype=""" & MapType.Substring(MapType.IndexOf(" ") + 1) & """, "
            End If
            If bwColor Then a &= "color=""bw"", "
            ' Example: "Lat / Long", Lon 8.5, Lat 47.3, AutoZoom off, Zoom 10 and "google
            ' satellite" give location=c(lon=8.5, lat=47.3), zoom=10, source="google",
            ' maptype="satellite".
            If a.EndsWith(", ") Then a = a.Substring(0, a.Length - 2)
            ' The result is only the argument list; RCode wraps it in the get_map call.
            Return a
        End Function

    End Class

End Class
