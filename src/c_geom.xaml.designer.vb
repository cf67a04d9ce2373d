Partial Public Class c_geom
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector

    '''<summary>
    '''Connect
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.grd = CType(target,System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 2) Then
            Me.cb_Geom = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_Geom.SelectionChanged, Sub(a0 As Object, a1 As System.Windows.Controls.SelectionChangedEventArgs) RefreshGUI()
            Return
        End If
        If (connectionId = 3) Then
            Me.lbl_group = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 4) Then
            Me.txt_group = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_group.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_group_TextChanged)
            AddHandler Me.txt_group.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 5) Then
            Me.cb_group = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_group.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_group_SelectionChanged)
            Return
        End If
        If (connectionId = 6) Then
            Me.img_group = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 7) Then
            Me.lbl_conds = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 8) Then
            Me.txt_conds = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_conds.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_conds_TextChanged)
            AddHandler Me.txt_conds.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 9) Then
            Me.cb_conds = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_conds.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_conds_SelectionChanged)
            Return
        End If
        If (connectionId = 10) Then
            Me.img_conds = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 11) Then
            Me.lbl_area = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 12) Then
            Me.txt_area = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_area.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_area_TextChanged)
            AddHandler Me.txt_area.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 13) Then
            Me.cb_area = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_area.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_area_SelectionChanged)
            Return
        End If
        If (connectionId = 14) Then
            Me.img_area = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 15) Then
            Me.lbl_subgroup = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 16) Then
            Me.txt_subgroup = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_subgroup.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_subgroup_TextChanged)
            AddHandler Me.txt_subgroup.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 17) Then
            Me.cb_subgroup = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_subgroup.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_subgroup_SelectionChanged)
            Return
        End If
        If (connectionId = 18) Then
            Me.img_subgroup = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 19) Then
            Me.lbl_scale = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 20) Then
            Me.txt_scale = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_scale.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_scale_TextChanged)
            AddHandler Me.txt_scale.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 21) Then
            Me.cb_scale = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_scale.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_scale_SelectionChanged)
            Return
        End If
        If (connectionId = 22) Then
            Me.img_scale = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 23) Then
            Me.lbl_rel_min_height = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 24) Then
            Me.txt_rel_min_height = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_rel_min_height.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_rel_min_height_TextChanged)
            AddHandler Me.txt_rel_min_height.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 25) Then
            Me.cb_rel_min_height = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_rel_min_height.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_rel_min_height_SelectionChanged)
            Return
        End If
        If (connectionId = 26) Then
            Me.img_rel_min_height = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 27) Then
            Me.lbl_min_height = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 28) Then
            Me.txt_min_height = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_min_height.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_min_height_TextChanged)
            AddHandler Me.txt_min_height.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 29) Then
            Me.cb_min_height = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_min_height.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_min_height_SelectionChanged)
            Return
        End If
        If (connectionId = 30) Then
            Me.img_min_height = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 31) Then
            Me.lbl_min_width = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 32) Then
            Me.txt_min_width = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_min_width.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_min_width_TextChanged)
            AddHandler Me.txt_min_width.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 33) Then
            Me.cb_min_width = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_min_width.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_min_width_SelectionChanged)
            Return
        End If
        If (connectionId = 34) Then
            Me.img_min_width = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 35) Then
            Me.lbl_x = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 36) Then
            Me.txt_x = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_x.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_x_TextChanged)
            AddHandler Me.txt_x.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 37) Then
            Me.cb_x = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_x.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_x_SelectionChanged)
            Return
        End If
        If (connectionId = 38) Then
            Me.img_x = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 39) Then
            Me.lbl_xend = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 40) Then
            Me.txt_xend = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_xend.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_xend_TextChanged)
            AddHandler Me.txt_xend.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 41) Then
            Me.cb_xend = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_xend.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_xend_SelectionChanged)
            Return
        End If
        If (connectionId = 42) Then
            Me.img_xend = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 43) Then
            Me.lbl_xmax = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 44) Then
            Me.txt_xmax = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_xmax.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_xmax_TextChanged)
            AddHandler Me.txt_xmax.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 45) Then
            Me.cb_xmax = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_xmax.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_xmax_SelectionChanged)
            Return
        End If
        If (connectionId = 46) Then
            Me.img_xmax = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 47) Then
            Me.lbl_xmin = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 48) Then
            Me.txt_xmin = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_xmin.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_xmin_TextChanged)
            AddHandler Me.txt_xmin.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 49) Then
            Me.cb_xmin = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_xmin.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_xmin_SelectionChanged)
            Return
        End If
        If (connectionId = 50) Then
            Me.img_xmin = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 51) Then
            Me.lbl_y = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 52) Then
            Me.txt_y = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_y.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_y_TextChanged)
            AddHandler Me.txt_y.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 53) Then
            Me.cb_y = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_y.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_y_SelectionChanged)
            Return
        End If
        If (connectionId = 54) Then
            Me.img_y = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 55) Then
            Me.lbl_yend = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 56) Then
            Me.txt_yend = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_yend.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_yend_TextChanged)
            AddHandler Me.txt_yend.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 57) Then
            Me.cb_yend = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_yend.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_yend_SelectionChanged)
            Return
        End If
        If (connectionId = 58) Then
            Me.img_yend = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 59) Then
            Me.lbl_ymax = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 60) Then
            Me.txt_ymax = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_ymax.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_ymax_TextChanged)
            AddHandler Me.txt_ymax.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 61) Then
            Me.cb_ymax = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_ymax.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_ymax_SelectionChanged)
            Return
        End If
        If (connectionId = 62) Then
            Me.img_ymax = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 63) Then
            Me.lbl_ymin = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 64) Then
            Me.txt_ymin = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_ymin.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_ymin_TextChanged)
            AddHandler Me.txt_ymin.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 65) Then
            Me.cb_ymin = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_ymin.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_ymin_SelectionChanged)
            Return
        End If
        If (connectionId = 66) Then
            Me.img_ymin = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 67) Then
            Me.lbl_z = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 68) Then
            Me.txt_z = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_z.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_z_TextChanged)
            AddHandler Me.txt_z.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 69) Then
            Me.cb_z = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_z.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_z_SelectionChanged)
            Return
        End If
        If (connectionId = 70) Then
            Me.img_z = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 71) Then
            Me.lbl_xintercept = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_xintercept.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_xintercept_Checked)
            AddHandler Me.lbl_xintercept.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_xintercept_Unchecked)
            Return
        End If
        If (connectionId = 72) Then
            Me.txt_xintercept = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_xintercept.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_xintercept_TextChanged)
            AddHandler Me.txt_xintercept.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 73) Then
            Me.cb_xintercept = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_xintercept.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_xintercept_SelectionChanged)
            Return
        End If
        If (connectionId = 74) Then
            Me.img_xintercept = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 75) Then
            Me.lbl_yintercept = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_yintercept.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_yintercept_Checked)
            AddHandler Me.lbl_yintercept.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_yintercept_Unchecked)
            Return
        End If
        If (connectionId = 76) Then
            Me.txt_yintercept = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_yintercept.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_yintercept_TextChanged)
            AddHandler Me.txt_yintercept.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 77) Then
            Me.cb_yintercept = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_yintercept.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_yintercept_SelectionChanged)
            Return
        End If
        If (connectionId = 78) Then
            Me.img_yintercept = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 79) Then
            Me.lbl_x0 = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_x0.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_x0_Checked)
            AddHandler Me.lbl_x0.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_x0_Unchecked)
            Return
        End If
        If (connectionId = 80) Then
            Me.txt_x0 = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_x0.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_x0_TextChanged)
            AddHandler Me.txt_x0.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 81) Then
            Me.cb_x0 = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_x0.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_x0_SelectionChanged)
            Return
        End If
        If (connectionId = 82) Then
            Me.img_x0 = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 83) Then
            Me.lbl_y0 = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_y0.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_y0_Checked)
            AddHandler Me.lbl_y0.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_y0_Unchecked)
            Return
        End If
        If (connectionId = 84) Then
            Me.txt_y0 = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_y0.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_y0_TextChanged)
            AddHandler Me.txt_y0.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 85) Then
            Me.cb_y0 = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_y0.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_y0_SelectionChanged)
            Return
        End If
        If (connectionId = 86) Then
            Me.img_y0 = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 87) Then
            Me.lbl_r = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_r.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_r_Checked)
            AddHandler Me.lbl_r.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_r_Unchecked)
            Return
        End If
        If (connectionId = 88) Then
            Me.txt_r = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_r.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_r_TextChanged)
            AddHandler Me.txt_r.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 89) Then
            Me.cb_r = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_r.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_r_SelectionChanged)
            Return
        End If
        If (connectionId = 90) Then
            Me.img_r = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 91) Then
            Me.lbl_r0 = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_r0.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_r0_Checked)
            AddHandler Me.lbl_r0.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_r0_Unchecked)
            Return
        End If
        If (connectionId = 92) Then
            Me.txt_r0 = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_r0.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_r0_TextChanged)
            AddHandler Me.txt_r0.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 93) Then
            Me.cb_r0 = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_r0.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_r0_SelectionChanged)
            Return
        End If
        If (connectionId = 94) Then
            Me.img_r0 = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 95) Then
            Me.lbl_start = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_start.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_start_Checked)
            AddHandler Me.lbl_start.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_start_Unchecked)
            Return
        End If
        If (connectionId = 96) Then
            Me.txt_start = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_start.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_start_TextChanged)
            AddHandler Me.txt_start.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 97) Then
            Me.cb_start = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_start.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_start_SelectionChanged)
            Return
        End If
        If (connectionId = 98) Then
            Me.img_start = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 99) Then
            Me.lbl_end = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_end.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_end_Checked)
            AddHandler Me.lbl_end.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_end_Unchecked)
            Return
        End If
        If (connectionId = 100) Then
            Me.txt_end = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_end.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_end_TextChanged)
            AddHandler Me.txt_end.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 101) Then
            Me.cb_end = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_end.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_end_SelectionChanged)
            Return
        End If
        If (connectionId = 102) Then
            Me.img_end = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 103) Then
            Me.lbl_expand = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_expand.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_expand_Checked)
            AddHandler Me.lbl_expand.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_expand_Unchecked)
            Return
        End If
        If (connectionId = 104) Then
            Me.txt_expand = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_expand.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_expand_TextChanged)
            AddHandler Me.txt_expand.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 105) Then
            Me.cb_expand = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_expand.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_expand_SelectionChanged)
            Return
        End If
        If (connectionId = 106) Then
            Me.img_expand = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 107) Then
            Me.lbl_slope = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_slope.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_slope_Checked)
            AddHandler Me.lbl_slope.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_slope_Unchecked)
            Return
        End If
        If (connectionId = 108) Then
            Me.txt_slope = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_slope.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_slope_TextChanged)
            AddHandler Me.txt_slope.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 109) Then
            Me.cb_slope = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_slope.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_slope_SelectionChanged)
            Return
        End If
        If (connectionId = 110) Then
            Me.img_slope = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 111) Then
            Me.lbl_intercept = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_intercept.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_intercept_Checked)
            AddHandler Me.lbl_intercept.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_intercept_Unchecked)
            Return
        End If
        If (connectionId = 112) Then
            Me.txt_intercept = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_intercept.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_intercept_TextChanged)
            AddHandler Me.txt_intercept.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 113) Then
            Me.cb_intercept = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_intercept.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_intercept_SelectionChanged)
            Return
        End If
        If (connectionId = 114) Then
            Me.img_intercept = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 115) Then
            Me.lbl_lower = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_lower.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_lower_Checked)
            AddHandler Me.lbl_lower.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_lower_Unchecked)
            Return
        End If
        If (connectionId = 116) Then
            Me.txt_lower = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_lower.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_lower_TextChanged)
            AddHandler Me.txt_lower.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 117) Then
            Me.cb_lower = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_lower.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_lower_SelectionChanged)
            Return
        End If
        If (connectionId = 118) Then
            Me.img_lower = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 119) Then
            Me.lbl_middle = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_middle.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_middle_Checked)
            AddHandler Me.lbl_middle.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_middle_Unchecked)
            Return
        End If
        If (connectionId = 120) Then
            Me.txt_middle = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_middle.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_middle_TextChanged)
            AddHandler Me.txt_middle.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 121) Then
            Me.cb_middle = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_middle.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_middle_SelectionChanged)
            Return
        End If
        If (connectionId = 122) Then
            Me.img_middle = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 123) Then
            Me.lbl_upper = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_upper.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_upper_Checked)
            AddHandler Me.lbl_upper.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_upper_Unchecked)
            Return
        End If
        If (connectionId = 124) Then
            Me.txt_upper = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_upper.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_upper_TextChanged)
            AddHandler Me.txt_upper.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 125) Then
            Me.cb_upper = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_upper.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_upper_SelectionChanged)
            Return
        End If
        If (connectionId = 126) Then
            Me.img_upper = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 127) Then
            Me.lbl_alpha = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_alpha.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_alpha_Checked)
            AddHandler Me.lbl_alpha.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_alpha_Unchecked)
            Return
        End If
        If (connectionId = 128) Then
            Me.txt_alpha = CType(target,Norvetix.c_txt_Alhpa)
            Return
        End If
        If (connectionId = 129) Then
            Me.cb_alpha = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_alpha.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_alpha_SelectionChanged)
            Return
        End If
        If (connectionId = 130) Then
            Me.img_alpha = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 131) Then
            Me.lbl_color = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_color.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_color_Checked)
            AddHandler Me.lbl_color.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_color_Unchecked)
            Return
        End If
        If (connectionId = 132) Then
            Me.txt_color = CType(target,Norvetix.c_txt_Color)
            Return
        End If
        If (connectionId = 133) Then
            Me.cb_color = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_color.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_color_SelectionChanged)
            Return
        End If
        If (connectionId = 134) Then
            Me.img_color = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 135) Then
            Me.lbl_fill = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_fill.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_fill_Checked)
            AddHandler Me.lbl_fill.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_fill_Unchecked)
            Return
        End If
        If (connectionId = 136) Then
            Me.txt_fill = CType(target,Norvetix.c_txt_Fill)
            Return
        End If
        If (connectionId = 137) Then
            Me.cb_fill = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_fill.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_fill_SelectionChanged)
            Return
        End If
        If (connectionId = 138) Then
            Me.img_fill = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 139) Then
            Me.lbl_size = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_size.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_size_Checked)
            AddHandler Me.lbl_size.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_size_Unchecked)
            Return
        End If
        If (connectionId = 140) Then
            Me.txt_size = CType(target,Norvetix.c_txt_Size)
            Return
        End If
        If (connectionId = 141) Then
            Me.cb_size = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_size.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_size_SelectionChanged)
            Return
        End If
        If (connectionId = 142) Then
            Me.img_size = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 143) Then
            Me.lbl_stroke = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_stroke.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_stroke_Checked)
            AddHandler Me.lbl_stroke.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_stroke_Unchecked)
            Return
        End If
        If (connectionId = 144) Then
            Me.txt_stroke = CType(target,Norvetix.c_txt_Stroke)
            Return
        End If
        If (connectionId = 145) Then
            Me.cb_stroke = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_stroke.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_stroke_SelectionChanged)
            Return
        End If
        If (connectionId = 146) Then
            Me.img_stroke = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 147) Then
            Me.lbl_lineheight = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_lineheight.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_lineheight_Checked)
            AddHandler Me.lbl_lineheight.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_lineheight_Unchecked)
            Return
        End If
        If (connectionId = 148) Then
            Me.txt_lineheight = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_lineheight.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_lineheight_TextChanged)
            AddHandler Me.txt_lineheight.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 149) Then
            Me.cb_lineheight = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_lineheight.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_lineheight_SelectionChanged)
            Return
        End If
        If (connectionId = 150) Then
            Me.img_lineheight = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 151) Then
            Me.lbl_shape = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_shape.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_shape_Checked)
            AddHandler Me.lbl_shape.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_shape_Unchecked)
            Return
        End If
        If (connectionId = 152) Then
            Me.txt_shape = CType(target,Norvetix.c_txt_PointShape)
            Return
        End If
        If (connectionId = 153) Then
            Me.cb_shape = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_shape.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_shape_SelectionChanged)
            Return
        End If
        If (connectionId = 154) Then
            Me.img_shape = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 155) Then
            Me.lbl_linetype = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_linetype.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_linetype_Checked)
            AddHandler Me.lbl_linetype.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_linetype_Unchecked)
            Return
        End If
        If (connectionId = 156) Then
            Me.txt_linetype = CType(target,Norvetix.c_txt_LineType)
            Return
        End If
        If (connectionId = 157) Then
            Me.cb_linetype = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_linetype.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_linetype_SelectionChanged)
            Return
        End If
        If (connectionId = 158) Then
            Me.img_linetype = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 159) Then
            Me.lbl_label = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_label.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_label_Checked)
            AddHandler Me.lbl_label.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_label_Unchecked)
            Return
        End If
        If (connectionId = 160) Then
            Me.txt_label = CType(target,Norvetix.c_txt_label)
            Return
        End If
        If (connectionId = 161) Then
            Me.cb_label = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_label.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_label_SelectionChanged)
            Return
        End If
        If (connectionId = 162) Then
            Me.img_label = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 163) Then
            Me.lbl_family = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_family.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_family_Checked)
            AddHandler Me.lbl_family.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_family_Unchecked)
            Return
        End If
        If (connectionId = 164) Then
            Me.txt_family = CType(target,Norvetix.c_txt_FontFamily)
            Return
        End If
        If (connectionId = 165) Then
            Me.cb_family = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_family.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_family_SelectionChanged)
            Return
        End If
        If (connectionId = 166) Then
            Me.img_family = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 167) Then
            Me.lbl_fontface = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_fontface.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_fontface_Checked)
            AddHandler Me.lbl_fontface.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_fontface_Unchecked)
            Return
        End If
        If (connectionId = 168) Then
            Me.txt_fontface = CType(target,Norvetix.c_txt_FontFace)
            Return
        End If
        If (connectionId = 169) Then
            Me.cb_fontface = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_fontface.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_fontface_SelectionChanged)
            Return
        End If
        If (connectionId = 170) Then
            Me.img_fontface = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 171) Then
            Me.lbl_hjust = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_hjust.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_hjust_Checked)
            AddHandler Me.lbl_hjust.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_hjust_Unchecked)
            Return
        End If
        If (connectionId = 172) Then
            Me.txt_hjust = CType(target,Norvetix.c_txt_hjust)
            Return
        End If
        If (connectionId = 173) Then
            Me.cb_hjust = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_hjust.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_hjust_SelectionChanged)
            Return
        End If
        If (connectionId = 174) Then
            Me.img_hjust = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 175) Then
            Me.lbl_vjust = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_vjust.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_vjust_Checked)
            AddHandler Me.lbl_vjust.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_vjust_Unchecked)
            Return
        End If
        If (connectionId = 176) Then
            Me.txt_vjust = CType(target,Norvetix.c_txt_vjust)
            Return
        End If
        If (connectionId = 177) Then
            Me.cb_vjust = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_vjust.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_vjust_SelectionChanged)
            Return
        End If
        If (connectionId = 178) Then
            Me.img_vjust = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 179) Then
            Me.lbl_angle = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_angle.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_angle_Checked)
            AddHandler Me.lbl_angle.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_angle_Unchecked)
            Return
        End If
        If (connectionId = 180) Then
            Me.txt_angle = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_angle.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_angle_TextChanged)
            AddHandler Me.txt_angle.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 181) Then
            Me.cb_angle = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_angle.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_angle_SelectionChanged)
            Return
        End If
        If (connectionId = 182) Then
            Me.img_angle = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 183) Then
            Me.lbl_weigth = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_weigth.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_weigth_Checked)
            AddHandler Me.lbl_weigth.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_weigth_Unchecked)
            Return
        End If
        If (connectionId = 184) Then
            Me.txt_weigth = CType(target,Norvetix.c_txt_Weigth)
            Return
        End If
        If (connectionId = 185) Then
            Me.cb_weigth = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_weigth.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_weigth_SelectionChanged)
            Return
        End If
        If (connectionId = 186) Then
            Me.img_weigth = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 187) Then
            Me.lbl_width = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_width.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_width_Checked)
            AddHandler Me.lbl_width.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_width_Unchecked)
            Return
        End If
        If (connectionId = 188) Then
            Me.txt_width = CType(target,Norvetix.c_txt_width)
            Return
        End If
        If (connectionId = 189) Then
            Me.cb_width = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_width.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_width_SelectionChanged)
            Return
        End If
        If (connectionId = 190) Then
            Me.img_width = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 191) Then
            Me.lbl_heigth = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_heigth.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_heigth_Checked)
            AddHandler Me.lbl_heigth.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_heigth_Unchecked)
            Return
        End If
        If (connectionId = 192) Then
            Me.txt_heigth = CType(target,Norvetix.c_txt_height)
            Return
        End If
        If (connectionId = 193) Then
            Me.cb_heigth = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_heigth.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_heigth_SelectionChanged)
            Return
        End If
        If (connectionId = 194) Then
            Me.img_heigth = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 195) Then
            Me.lbl_radius = CType(target,System.Windows.Controls.CheckBox)
            AddHandler Me.lbl_radius.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_radius_Checked)
            AddHandler Me.lbl_radius.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.lbl_radius_Unchecked)
            Return
        End If
        If (connectionId = 196) Then
            Me.txt_radius = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.txt_radius.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.txt_radius_TextChanged)
            AddHandler Me.txt_radius.KeyUp, New System.Windows.Input.KeyEventHandler(AddressOf Me.txt_Data_KeyUp)
            Return
        End If
        If (connectionId = 197) Then
            Me.cb_radius = CType(target,System.Windows.Controls.ComboBox)
            AddHandler Me.cb_radius.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.cb_radius_SelectionChanged)
            Return
        End If
        If (connectionId = 198) Then
            Me.img_radius = CType(target,System.Windows.Controls.Image)
            Return
        End If
        Me._contentLoaded = True
    End Sub

End Class
