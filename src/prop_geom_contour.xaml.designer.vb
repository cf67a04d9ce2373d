Partial Public Class prop_geom_contour
    Inherits System.Windows.Controls.UserControl
    
    '''<summary>
    '''dataAES Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents dataAES As Norvetix.c_geom_aes
    
    '''<summary>
    '''txt_StatPos Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents txt_StatPos As Norvetix.c_Stat_Pos
    
    '''<summary>
    '''lbl_lineend Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lbl_lineend As System.Windows.Controls.Label
    
    '''<summary>
    '''cb_lineend Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cb_lineend As System.Windows.Controls.ComboBox
    
    '''<summary>
    '''lbl_linejoin Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lbl_linejoin As System.Windows.Controls.Label
    
    '''<summary>
    '''cb_linejoin Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cb_linejoin As System.Windows.Controls.ComboBox
    
    '''<summary>
    '''txt_linemitre Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents txt_linemitre As System.Windows.Controls.TextBox
    
    '''<summary>
    '''chb_na_rm Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents chb_na_rm As System.Windows.Controls.CheckBox
    
    '''<summary>
    '''lbl_Show_Legend Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lbl_Show_Legend As System.Windows.Controls.Label
    
    '''<summary>
    '''cb_ShowLegend Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cb_ShowLegend As System.Windows.Controls.ComboBox
    
    '''<summary>
    '''chb_inheritAes Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents chb_inheritAes As System.Windows.Controls.CheckBox
End Class
