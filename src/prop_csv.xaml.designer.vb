'''<summary>
'''prop_csv
'''</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class prop_csv
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",6)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txt_fileName As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",65)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents header As System.Windows.Controls.CheckBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",97)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txt_sep As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",128)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txt_dec As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",149)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txt_quote As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",179)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txt_col_names As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",207)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents chb_as_is As System.Windows.Controls.CheckBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",218)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txt_NA_strings As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",258)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txt_col_classes As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",278)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txt_nrows As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",289)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txt_skip As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",295)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents chb_check_names As System.Windows.Controls.CheckBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",301)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents chb_fill As System.Windows.Controls.CheckBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",307)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents chb_strip_white As System.Windows.Controls.CheckBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",313)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents chb_blank_lines_skip As System.Windows.Controls.CheckBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",327)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txt_comment_char As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",342)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents cb_Encoding As System.Windows.Controls.ComboBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",357)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents chb_skipNul As System.Windows.Controls.CheckBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",378)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txt_text As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    Private _contentLoaded As Boolean
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/Norvetix;component/controls/data/prop_csv.xaml", System.UriKind.Relative)
        
        #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",1)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
        
        #End ExternalSource
    End Sub
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.txt_fileName = CType(target,System.Windows.Controls.TextBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",6)
            AddHandler Me.txt_fileName.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_fileName_TextChanged)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",6)
            AddHandler Me.txt_fileName.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 2) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",19)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 3) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",20)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_1)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 4) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",21)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_2)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 5) Then
            Me.header = CType(target,System.Windows.Controls.CheckBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",65)
            AddHandler Me.header.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.header_Checked)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",65)
            AddHandler Me.header.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.header_Unchecked)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 6) Then
            Me.txt_sep = CType(target,System.Windows.Controls.TextBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",97)
            AddHandler Me.txt_sep.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_sep_TextChanged)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",97)
            AddHandler Me.txt_sep.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 7) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",102)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_3)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 8) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",103)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_4)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 9) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",104)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_5)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 10) Then
            Me.txt_dec = CType(target,System.Windows.Controls.TextBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",128)
            AddHandler Me.txt_dec.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_dec_TextChanged)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",128)
            AddHandler Me.txt_dec.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 11) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",133)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_6)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 12) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",134)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_7)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 13) Then
            Me.txt_quote = CType(target,System.Windows.Controls.TextBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",149)
            AddHandler Me.txt_quote.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_quote_TextChanged)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",149)
            AddHandler Me.txt_quote.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 14) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",154)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_14)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 15) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",155)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_15)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 16) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",156)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_16)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 17) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",157)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_17)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 18) Then
            Me.txt_col_names = CType(target,System.Windows.Controls.TextBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",179)
            AddHandler Me.txt_col_names.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_col_names_TextChanged)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",179)
            AddHandler Me.txt_col_names.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 19) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",184)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_8)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 20) Then
            Me.chb_as_is = CType(target,System.Windows.Controls.CheckBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",207)
            AddHandler Me.chb_as_is.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.chb_as_is_Checked)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",207)
            AddHandler Me.chb_as_is.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.chb_as_is_Unchecked)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 21) Then
            Me.txt_NA_strings = CType(target,System.Windows.Controls.TextBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",218)
            AddHandler Me.txt_NA_strings.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_NA_strings_TextChanged)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",218)
            AddHandler Me.txt_NA_strings.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 22) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",223)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_9)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 23) Then
            Me.txt_col_classes = CType(target,System.Windows.Controls.TextBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",258)
            AddHandler Me.txt_col_classes.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_col_classes_TextChanged)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",258)
            AddHandler Me.txt_col_classes.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 24) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",263)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_10)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 25) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",264)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_10)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 26) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",265)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_10)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 27) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",266)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_10)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 28) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",267)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_10)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 29) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",268)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_10)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 30) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",269)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_10)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 31) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",270)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_10)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 32) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",271)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_10)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 33) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",272)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_10)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 34) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",273)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_10)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 35) Then
            Me.txt_nrows = CType(target,System.Windows.Controls.TextBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",278)
            AddHandler Me.txt_nrows.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_nrows_TextChanged)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",278)
            AddHandler Me.txt_nrows.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 36) Then
            Me.txt_skip = CType(target,System.Windows.Controls.TextBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",289)
            AddHandler Me.txt_skip.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_skip_TextChanged)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",289)
            AddHandler Me.txt_skip.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 37) Then
            Me.chb_check_names = CType(target,System.Windows.Controls.CheckBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",295)
            AddHandler Me.chb_check_names.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.chb_check_names_Checked)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",295)
            AddHandler Me.chb_check_names.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.chb_check_names_Unchecked)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 38) Then
            Me.chb_fill = CType(target,System.Windows.Controls.CheckBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",301)
            AddHandler Me.chb_fill.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.chb_fill_Checked)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",301)
            AddHandler Me.chb_fill.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.chb_fill_Unchecked)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 39) Then
            Me.chb_strip_white = CType(target,System.Windows.Controls.CheckBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",307)
            AddHandler Me.chb_strip_white.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.chb_strip_white_Checked)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",307)
            AddHandler Me.chb_strip_white.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.chb_strip_white_Unchecked)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 40) Then
            Me.chb_blank_lines_skip = CType(target,System.Windows.Controls.CheckBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",313)
            AddHandler Me.chb_blank_lines_skip.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.chb_blank_lines_skip_Checked)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",313)
            AddHandler Me.chb_blank_lines_skip.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.chb_blank_lines_skip_Unchecked)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 41) Then
            Me.txt_comment_char = CType(target,System.Windows.Controls.TextBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",327)
            AddHandler Me.txt_comment_char.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_comment_char_TextChanged)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",327)
            AddHandler Me.txt_comment_char.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 42) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",332)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_11)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 43) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",333)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_12)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 44) Then
            Me.cb_Encoding = CType(target,System.Windows.Controls.ComboBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",342)
            AddHandler Me.cb_Encoding.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_Encoding_SelectionChanged)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 45) Then
            Me.chb_skipNul = CType(target,System.Windows.Controls.CheckBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",357)
            AddHandler Me.chb_skipNul.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.chb_skipNul_Checked)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",357)
            AddHandler Me.chb_skipNul.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.chb_skipNul_Unchecked)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 46) Then
            Me.txt_text = CType(target,System.Windows.Controls.TextBox)
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",378)
            AddHandler Me.txt_text.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_text_TextChanged)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 47) Then
            
            #ExternalSource("..\..\..\Controls\Data\prop_csv.xaml",392)
            AddHandler CType(target,System.Windows.Controls.MenuItem).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MenuItem_Click_13)
            
            #End ExternalSource
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
