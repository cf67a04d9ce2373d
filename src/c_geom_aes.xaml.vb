<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class c_geom_aes
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' m_geom is Nothing until some caller assigns it. Because it is a public field, any holder of
    ''' this control can replace it, so read it when it is needed rather than caching it.
    ''' </summary>
    Public m_geom As DataClass.geom_aes
    ''' <summary>
    ''' obj is typed Object and accepts any reference. Using its members requires a cast or late
    ''' binding.
    ''' </summary>
    Public obj As Object

    ''' <summary>
    ''' Every control is declared Friend WithEvents. Assigning a different control to one of these
    ''' fields moves its Handles-clause handlers from the old instance to the new one, and assigning
    ''' Nothing detaches them.
    ''' </summary>
    Friend WithEvents grd As System.Windows.Controls.Grid
    ''' <summary>
    ''' The Data row has no img_ field, unlike every other row. Any code that treats rows as label,
    ''' text, combo and image sets has no image to reach for this row.
    ''' </summary>
    Friend WithEvents lbl_Data As System.Windows.Controls.Label
    Friend WithEvents txt_Data As c_txt_Data
    Friend WithEvents cb_Data As System.Windows.Controls.ComboBox
    Friend WithEvents lbl_group As System.Windows.Controls.Label
    Friend WithEvents txt_group As System.Windows.Controls.TextBox
    Friend WithEvents cb_group As System.Windows.Controls.ComboBox
    Friend WithEvents img_group As System.Windows.Controls.Image
    Friend WithEvents lbl_x As System.Windows.Controls.Label
    Friend WithEvents txt_x As System.Windows.Controls.TextBox
    Friend WithEvents cb_x As System.Windows.Controls.ComboBox
    Friend WithEvents img_x As System.Windows.Controls.Image
    Friend WithEvents lbl_conds As System.Windows.Controls.Label
    Friend WithEvents txt_conds As System.Windows.Controls.TextBox
    Friend WithEvents cb_conds As System.Windows.Controls.ComboBox
    Friend WithEvents img_conds As System.Windows.Controls.Image
    Friend WithEvents lbl_area As System.Windows.Controls.Label
    Friend WithEvents txt_area As System.Windows.Controls.TextBox
    Friend WithEvents cb_area As System.Windows.Controls.ComboBox
    Friend WithEvents img_area As System.Windows.Controls.Image
    Friend WithEvents lbl_subgroup As System.Windows.Controls.Label
    Friend WithEvents txt_subgroup As System.Windows.Controls.TextBox
    Friend WithEvents cb_subgroup As System.Windows.Controls.ComboBox
    Friend WithEvents img_subgroup As System.Windows.Controls.Image
    Friend WithEvents lbl_mapID As System.Windows.Controls.Label
    Friend WithEvents txt_mapID As System.Windows.Controls.TextBox
    Friend WithEvents cb_mapID As System.Windows.Controls.ComboBox
    Friend WithEvents img_mapID As System.Windows.Controls.Image
    Friend WithEvents lbl_xend As System.Windows.Controls.Label
    Friend WithEvents txt_xend As System.Windows.Controls.TextBox
    Friend WithEvents cb_xend As System.Windows.Controls.ComboBox
    Friend WithEvents img_xend As System.Windows.Controls.Image
    Friend WithEvents lbl_xmax As System.Windows.Controls.Label
    Friend WithEvents txt_xmax As System.Windows.Controls.TextBox
    Friend WithEvents cb_xmax As System.Windows.Controls.ComboBox
    Friend WithEvents img_xmax As System.Windows.Controls.Image
    Friend WithEvents lbl_xmin As System.Windows.Controls.Label
    Friend WithEvents txt_xmin As System.Windows.Controls.TextBox
    Friend WithEvents cb_xmin As System.Windows.Controls.ComboBox
    Friend WithEvents img_xmin As System.Windows.Controls.Image
    Friend WithEvents lbl_y As System.Windows.Controls.Label
    Friend WithEvents txt_y As System.Windows.Controls.TextBox
    Friend WithEvents cb_y As System.Windows.Controls.ComboBox
    Friend WithEvents img_y As System.Windows.Controls.Image
    Friend WithEvents lbl_yend As System.Windows.Controls.Label
    Friend WithEvents txt_yend As System.Windows.Controls.TextBox
    Friend WithEvents cb_yend As System.Windows.Controls.ComboBox
    Friend WithEvents img_yend As System.Windows.Controls.Image
    Friend WithEvents lbl_ymax As System.Windows.Controls.Label
    Friend WithEvents txt_ymax As System.Windows.Controls.TextBox
    Friend WithEvents cb_ymax As System.Windows.Controls.ComboBox
    Friend WithEvents img_ymax As System.Windows.Controls.Image
    Friend WithEvents lbl_ymin As System.Windows.Controls.Label
    Friend WithEvents txt_ymin As System.Windows.Controls.TextBox
    Friend WithEvents cb_ymin As System.Windows.Controls.ComboBox
    Friend WithEvents img_ymin As System.Windows.Controls.Image
    Friend WithEvents lbl_z As System.Windows.Controls.Label
    Friend WithEvents cb_stroke As System.Windows.Controls.ComboBox
    Friend WithEvents img_stroke As System.Windows.Controls.Image
    Friend WithEvents lbl_lineheight As System.Windows.Controls.CheckBox
    Friend WithEvents txt_lineheight As System.Windows.Controls.TextBox
    Friend WithEvents cb_lineheight As System.Windows.Controls.ComboBox
    Friend WithEvents img_lineheight As System.Windows.Controls.Image
    Friend WithEvents lbl_shape As System.Windows.Controls.CheckBox
    Friend WithEvents txt_shape As c_txt_PointShape
    Friend WithEvents cb_shape As System.Windows.Controls.ComboBox
    Friend WithEvents img_shape As System.Windows.Controls.Image
    Friend WithEvents lbl_linetype As System.Windows.Controls.CheckBox
    Friend WithEvents txt_linetype As c_txt_LineType
    Friend WithEvents cb_linetype As System.Windows.Controls.ComboBox
    Friend WithEvents img_linetype As System.Windows.Controls.Image
    Friend WithEvents lbl_label As System.Windows.Controls.CheckBox
    Friend WithEvents txt_label As c_txt_label
    Friend WithEvents cb_label As System.Windows.Controls.ComboBox
    Friend WithEvents img_label As System.Windows.Controls.Image
    Friend WithEvents lbl_family As System.Windows.Controls.CheckBox
    Friend WithEvents txt_family As c_txt_FontFamily
    Friend WithEvents cb_family As System.Windows.Controls.ComboBox
    Friend WithEvents img_family As System.Windows.Controls.Image
    Friend WithEvents lbl_fontface As System.Windows.Controls.CheckBox
    Friend WithEvents txt_fontface As c_txt_FontFace
    Friend WithEvents cb_fontface As System.Windows.Controls.ComboBox
    Friend WithEvents img_fontface As System.Windows.Controls.Image
    Friend WithEvents lbl_hjust As System.Windows.Controls.CheckBox
    Friend WithEvents txt_hjust As c_txt_hjust
    Friend WithEvents cb_hjust As System.Windows.Controls.ComboBox
    Friend WithEvents img_hjust As System.Windows.Controls.Image
    Friend WithEvents lbl_vjust As System.Windows.Controls.CheckBox
    Friend WithEvents txt_vjust As c_txt_vjust
    Friend WithEvents cb_vjust As System.Windows.Controls.ComboBox
    Friend WithEvents img_vjust As System.Windows.Controls.Image
    Friend WithEvents lbl_angle As System.Windows.Controls.CheckBox
    Friend WithEvents txt_angle As System.Windows.Controls.TextBox
    Friend WithEvents cb_angle As System.Windows.Controls.ComboBox
    Friend WithEvents img_angle As System.Windows.Controls.Image
    ''' <summary>
    ''' The weight row is spelled weigth in all four names and in the c_txt_Weigth type, so search
    ''' for that spelling.
    ''' </summary>
    Friend WithEvents lbl_weigth As System.Windows.Controls.CheckBox
    Friend WithEvents txt_weigth As c_txt_Weigth
    Friend WithEvents cb_weigth As System.Windows.Controls.ComboBox
    Friend WithEvents img_weigth As System.Windows.Controls.Image
    Friend WithEvents lbl_width As System.Windows.Controls.CheckBox
    Friend WithEvents txt_width As c_txt_width
    Friend WithEvents cb_width As System.Windows.Controls.ComboBox
    Friend WithEvents img_width As System.Windows.Controls.Image
    Friend WithEvents lbl_height As System.Windows.Controls.CheckBox
    Friend WithEvents txt_height As c_txt_height
    ''' <summary>
    ''' The height row's combo box and image are named cb_heigth and img_heigth, while its label and
    ''' text box use lbl_height and txt_height. Search for both spellings when changing this row, or
    ''' some of its controls will be missed.
    ''' </summary>
    Friend WithEvents cb_heigth As System.Windows.Controls.ComboBox
    Friend WithEvents img_heigth As System.Windows.Controls.Image
    Friend WithEvents lbl_radius As System.Windows.Controls.CheckBox
    Friend WithEvents txt_radius As System.Windows.Controls.TextBox
    Friend WithEvents cb_radius As System.Windows.Controls.ComboBox
    Friend WithEvents img_radius As System.Windows.Controls.Image
    Friend WithEvents lbl_map As System.Windows.Controls.Label
    Friend WithEvents txt_map As System.Windows.Controls.TextBox
    Friend WithEvents cb_map As System.Windows.Controls.ComboBox
    Friend WithEvents img_map As System.Windows.Controls.Image
    Friend WithEvents lbl_scale As System.Windows.Controls.Label
    Friend WithEvents txt_scale As System.Windows.Controls.TextBox
    Friend WithEvents cb_scale As System.Windows.Controls.ComboBox
    Friend WithEvents img_scale As System.Windows.Controls.Image
    Friend WithEvents lbl_rel_min_height As System.Windows.Controls.Label
    Friend WithEvents txt_rel_min_height As System.Windows.Controls.TextBox
    Friend WithEvents cb_rel_min_height As System.Windows.Controls.ComboBox
    Friend WithEvents img_rel_min_height As System.Windows.Controls.Image
    Friend WithEvents lbl_min_height As System.Windows.Controls.Label
    Friend WithEvents txt_min_height As System.Windows.Controls.TextBox
    Friend WithEvents cb_min_height As System.Windows.Controls.ComboBox
    Friend WithEvents img_min_height As System.Windows.Controls.Image
    Friend WithEvents lbl_min_width As System.Windows.Controls.Label
    Friend WithEvents txt_min_width As System.Windows.Controls.TextBox
    Friend WithEvents cb_min_width As System.Windows.Controls.ComboBox
    Friend WithEvents img_min_width As System.Windows.Controls.Image
    Friend WithEvents lbl_Text As System.Windows.Controls.CheckBox
    Friend WithEvents txt_Text As System.Windows.Controls.TextBox
    Friend WithEvents cb_Text As System.Windows.Controls.ComboBox

End Class
