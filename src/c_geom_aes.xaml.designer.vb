Partial Class c_geom_aes
    Inherits System.Windows.Controls.UserControl
    
    Friend WithEvents txt_z As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_z As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_z As System.Windows.Controls.Image
    
    Friend WithEvents lbl_x0 As System.Windows.Controls.Label
    
    Friend WithEvents txt_x0 As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_x0 As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_x0 As System.Windows.Controls.Image
    
    Friend WithEvents lbl_y0 As System.Windows.Controls.Label
    
    Friend WithEvents txt_y0 As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_y0 As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_y0 As System.Windows.Controls.Image
    
    Friend WithEvents lbl_r As System.Windows.Controls.Label
    
    Friend WithEvents txt_r As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_r As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_r As System.Windows.Controls.Image
    
    Friend WithEvents lbl_r0 As System.Windows.Controls.Label
    
    Friend WithEvents txt_r0 As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_r0 As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_r0 As System.Windows.Controls.Image
    
    Friend WithEvents lbl_start As System.Windows.Controls.Label
    
    Friend WithEvents txt_start As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_start As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_start As System.Windows.Controls.Image
    
    Friend WithEvents lbl_end As System.Windows.Controls.Label
    
    Friend WithEvents txt_end As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_end As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_end As System.Windows.Controls.Image
    
    Friend WithEvents lbl_explode As System.Windows.Controls.Label
    
    Friend WithEvents txt_explode As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_explode As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_explode As System.Windows.Controls.Image
    
    Friend WithEvents lbl_xintercept As System.Windows.Controls.CheckBox
    
    Friend WithEvents txt_xintercept As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_xintercept As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_xintercept As System.Windows.Controls.Image
    
    Friend WithEvents lbl_yintercept As System.Windows.Controls.CheckBox
    
    Friend WithEvents txt_yintercept As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_yintercept As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_yintercept As System.Windows.Controls.Image
    
    Friend WithEvents lbl_slope As System.Windows.Controls.CheckBox
    
    Friend WithEvents txt_slope As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_slope As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_slope As System.Windows.Controls.Image
    
    Friend WithEvents lbl_intercept As System.Windows.Controls.CheckBox
    
    Friend WithEvents txt_intercept As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_intercept As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_intercept As System.Windows.Controls.Image
    
    Friend WithEvents lbl_lower As System.Windows.Controls.CheckBox
    
    Friend WithEvents txt_lower As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_lower As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_lower As System.Windows.Controls.Image
    
    Friend WithEvents lbl_middle As System.Windows.Controls.CheckBox
    
    Friend WithEvents txt_middle As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_middle As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_middle As System.Windows.Controls.Image
    
    Friend WithEvents lbl_upper As System.Windows.Controls.CheckBox
    
    Friend WithEvents txt_upper As System.Windows.Controls.TextBox
    
    Friend WithEvents cb_upper As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_upper As System.Windows.Controls.Image
    
    Friend WithEvents lbl_alpha As System.Windows.Controls.CheckBox
    
    Friend WithEvents txt_alpha As Global.Norvetix.c_txt_Alhpa
    
    Friend WithEvents cb_alpha As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_alpha As System.Windows.Controls.Image
    
    Friend WithEvents lbl_color As System.Windows.Controls.CheckBox
    
    Friend WithEvents txt_color As Global.Norvetix.c_txt_Color
    
    Friend WithEvents cb_color As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_color As System.Windows.Controls.Image
    
    Friend WithEvents lbl_fill As System.Windows.Controls.CheckBox
    
    Friend WithEvents txt_fill As Global.Norvetix.c_txt_Fill
    
    Friend WithEvents cb_fill As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_fill As System.Windows.Controls.Image
    
    Friend WithEvents lbl_size As System.Windows.Controls.CheckBox
    
    Friend WithEvents txt_size As Global.Norvetix.c_txt_Size
    
    Friend WithEvents cb_size As System.Windows.Controls.ComboBox
    
    Friend WithEvents img_size As System.Windows.Controls.Image
    
    Friend WithEvents lbl_stroke As System.Windows.Controls.CheckBox
    
    Friend WithEvents txt_stroke As Global.Norvetix.c_txt_Stroke
End Class
