Imports System
Imports System.Resources
Partial Public Class c_geom
    Inherits System.Windows.Controls.UserControl
    ''' <summary>
    ''' Each visual property is served by up to four fields that share one suffix, such as lbl_x,
    ''' txt_x, cb_x and img_x. Code that pairs them by suffix relies on all four names staying in
    ''' step. m_geom and obj are plain public fields, not properties, so any caller can replace them
    ''' without this class being told.
    ''' </summary>
    Public m_geom As DataClass.stat_geom
    Public obj As Object
    ''' <summary>
    ''' Every control is declared Friend WithEvents so that Handles clauses can bind to it.
    ''' Assigning a different control to one of these fields moves those handlers from the old
    ''' control to the new one. Renaming a field breaks every Handles clause that names it.
    ''' </summary>
    Friend WithEvents grd As System.Windows.Controls.Grid
    ''' <summary>
    ''' Visual Basic identifiers ignore case, so cb_Geom and a field named cb_geom would clash. No
    ''' second field with that name can be added beside it.
    ''' </summary>
    Friend WithEvents cb_Geom As System.Windows.Controls.ComboBox
    ''' <summary>
    ''' The group, conds, area, subgroup, scale, min-size and position properties down to z show a
    ''' fixed Label caption. They have no check state to toggle, unlike the properties further down.
    ''' </summary>
    Friend WithEvents lbl_group As System.Windows.Controls.Label
    Friend WithEvents txt_group As System.Windows.Controls.TextBox
    Friend WithEvents cb_group As System.Windows.Controls.ComboBox
    Friend WithEvents img_group As System.Windows.Controls.Image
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
    Friend WithEvents lbl_x As System.Windows.Controls.Label
    Friend WithEvents txt_x As System.Windows.Controls.TextBox
    Friend WithEvents cb_x As System.Windows.Controls.ComboBox
    Friend WithEvents img_x As System.Windows.Controls.Image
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
    Friend WithEvents txt_z As System.Windows.Controls.TextBox
    Friend WithEvents cb_z As System.Windows.Controls.ComboBox
    Friend WithEvents img_z As System.Windows.Controls.Image
    ''' <summary>
    ''' From here on every lbl_ field is a CheckBox, not a Label, while lbl_group through lbl_z
    ''' above are Labels. Code that walks the properties by suffix must not cast every lbl_ field to
    ''' Label. IsChecked can only be read on the lbl_ fields from this point down.
    ''' </summary>
    Friend WithEvents lbl_xintercept As System.Windows.Controls.CheckBox
    Friend WithEvents txt_xintercept As System.Windows.Controls.TextBox
    Friend WithEvents cb_xintercept As System.Windows.Controls.ComboBox
    Friend WithEvents img_xintercept As System.Windows.Controls.Image
    Friend WithEvents lbl_yintercept As System.Windows.Controls.CheckBox
    Friend WithEvents txt_yintercept As System.Windows.Controls.TextBox
    Friend WithEvents cb_yintercept As System.Windows.Controls.ComboBox
    Friend WithEvents img_yintercept As System.Windows.Controls.Image
    Friend WithEvents lbl_x0 As System.Windows.Controls.CheckBox
    Friend WithEvents txt_x0 As System.Windows.Controls.TextBox
    Friend WithEvents cb_x0 As System.Windows.Controls.ComboBox
    Friend WithEvents img_x0 As System.Windows.Controls.Image
    Friend WithEvents lbl_y0 As System.Windows.Controls.CheckBox
    Friend WithEvents txt_y0 As System.Windows.Controls.TextBox
    Friend WithEvents cb_y0 As System.Windows.Controls.ComboBox
    Friend WithEvents img_y0 As System.Windows.Controls.Image
    Friend WithEvents lbl_r As System.Windows.Controls.CheckBox
    Friend WithEvents txt_r As System.Windows.Controls.TextBox
    Friend WithEvents cb_r As System.Windows.Controls.ComboBox
    Friend WithEvents img_r As System.Windows.Controls.Image
    Friend WithEvents lbl_r0 As System.Windows.Controls.CheckBox
    Friend WithEvents txt_r0 As System.Windows.Controls.TextBox
    Friend WithEvents cb_r0 As System.Windows.Controls.ComboBox
    Friend WithEvents img_r0 As System.Windows.Controls.Image
    Friend WithEvents lbl_start As System.Windows.Controls.CheckBox
    Friend WithEvents txt_start As System.Windows.Controls.TextBox
    Friend WithEvents cb_start As System.Windows.Controls.ComboBox
    Friend WithEvents img_start As System.Windows.Controls.Image
    Friend WithEvents lbl_end As System.Windows.Controls.CheckBox
    Friend WithEvents txt_end As System.Windows.Controls.TextBox
    Friend WithEvents cb_end As System.Windows.Controls.ComboBox
    Friend WithEvents img_end As System.Windows.Controls.Image
    Friend WithEvents lbl_expand As System.Windows.Controls.CheckBox
    Friend WithEvents txt_expand As System.Windows.Controls.TextBox
    Friend WithEvents cb_expand As System.Windows.Controls.ComboBox
    Friend WithEvents img_expand As System.Windows.Controls.Image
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
    ''' <summary>
    ''' txt_alpha and most txt_ fields after it are declared with their own input types instead of
    ''' TextBox. Only txt_lineheight, txt_angle and txt_radius stay plain TextBox in this part of
    ''' the list. Reach each one through its declared type. Changing a type here also changes which
    ''' events a Handles clause on that field can name.
    ''' </summary>
    Friend WithEvents txt_alpha As c_txt_Alhpa
    Friend WithEvents cb_alpha As System.Windows.Controls.ComboBox
    Friend WithEvents img_alpha As System.Windows.Controls.Image
    Friend WithEvents lbl_color As System.Windows.Controls.CheckBox
    Friend WithEvents txt_color As c_txt_Color
    Friend WithEvents cb_color As System.Windows.Controls.ComboBox
    Friend WithEvents img_color As System.Windows.Controls.Image
    Friend WithEvents lbl_fill As System.Windows.Controls.CheckBox
    Friend WithEvents txt_fill As c_txt_Fill
    Friend WithEvents cb_fill As System.Windows.Controls.ComboBox
    Friend WithEvents img_fill As System.Windows.Controls.Image
    Friend WithEvents lbl_size As System.Windows.Controls.CheckBox
    Friend WithEvents txt_size As c_txt_Size
    Friend WithEvents cb_size As System.Windows.Controls.ComboBox
    Friend WithEvents img_size As System.Windows.Controls.Image
    Friend WithEvents lbl_stroke As System.Windows.Controls.CheckBox
    Friend WithEvents txt_stroke As c_txt_Stroke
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
    ''' The names weigth and heigth, and the type name c_txt_Alhpa, are used exactly as spelled.
    ''' Anything that finds these controls or types by name has to use the same spelling.
    ''' </summary>
    Friend WithEvents lbl_weigth As System.Windows.Controls.CheckBox
    Friend WithEvents txt_weigth As c_txt_Weigth
    Friend WithEvents cb_weigth As System.Windows.Controls.ComboBox
    Friend WithEvents img_weigth As System.Windows.Controls.Image
    Friend WithEvents lbl_width As System.Windows.Controls.CheckBox
    Friend WithEvents txt_width As c_txt_width
    Friend WithEvents cb_width As System.Windows.Controls.ComboBox
    Friend WithEvents img_width As System.Windows.Controls.Image
    Friend WithEvents lbl_heigth As System.Windows.Controls.CheckBox
    Friend WithEvents txt_heigth As c_txt_height
    Friend WithEvents cb_heigth As System.Windows.Controls.ComboBox
    Friend WithEvents img_heigth As System.Windows.Controls.Image
    Friend WithEvents lbl_radius As System.Windows.Controls.CheckBox
    Friend WithEvents txt_radius As System.Windows.Controls.TextBox
    Friend WithEvents cb_radius As System.Windows.Controls.ComboBox
    Friend WithEvents img_radius As System.Windows.Controls.Image
End Class
