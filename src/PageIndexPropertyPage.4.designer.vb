<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PageIndexPropertyPage
    Inherits System.Windows.Forms.UserControl

    Public WithEvents txtRightMargin As System.Windows.Forms.TextBox
    Public WithEvents cmdMarginsToAll As System.Windows.Forms.Button
    Public WithEvents ILTabPage4 As System.Windows.Forms.TabPage
    Public WithEvents cmdBreakFont As System.Windows.Forms.Button
    Public WithEvents picBreakFont As System.Windows.Forms.PictureBox
    Public WithEvents txtBreakSpacing As System.Windows.Forms.TextBox
    Public WithEvents chkMissingHeaders As System.Windows.Forms.CheckBox
    Public WithEvents chkBreakHeader As System.Windows.Forms.CheckBox
    Public WithEvents chkBreakColumn As System.Windows.Forms.CheckBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents ILTabPage5 As System.Windows.Forms.TabPage
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents chkDisplayTitle As System.Windows.Forms.CheckBox
    Public WithEvents txtColumnTitle As System.Windows.Forms.TextBox
    Public WithEvents picTitleFont As System.Windows.Forms.PictureBox
    Public WithEvents cmdTitleFont As System.Windows.Forms.Button
    Public WithEvents picTitleBackground As System.Windows.Forms.PictureBox
    Public WithEvents cmdTitleBackground As System.Windows.Forms.Button
    Public WithEvents cmbTitleAlignment As System.Windows.Forms.ComboBox
    Public WithEvents cmdTitleSymbolsToAll As System.Windows.Forms.Button
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents cmdRemove As System.Windows.Forms.Button
    Public WithEvents lstListingColumns As System.Windows.Forms.ListBox
    Public WithEvents cmdRename As System.Windows.Forms.Button
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents Frame2 As System.Windows.Forms.Panel
    Public WithEvents OptDisplayDirectionLtoR As System.Windows.Forms.RadioButton
    Public WithEvents OptDisplayDirectionRtoL As System.Windows.Forms.RadioButton
    Public WithEvents Label38 As System.Windows.Forms.Label
    Public WithEvents lstDisplayOrder As System.Windows.Forms.ListBox
    Public WithEvents cmdOrderUp As System.Windows.Forms.Button
    Public WithEvents cmdOrderDown As System.Windows.Forms.Button
    Public WithEvents cmdOrderTop As System.Windows.Forms.Button
    Public WithEvents cmdOrderBottom As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.Panel
    Public WithEvents OptSortOrderDescending As System.Windows.Forms.RadioButton
    Public WithEvents OptSortOrderAscending As System.Windows.Forms.RadioButton
    Public WithEvents cmdSortBottom As System.Windows.Forms.Button
    Public WithEvents cmdSortTop As System.Windows.Forms.Button
    Public WithEvents cmdSortDown As System.Windows.Forms.Button
    Public WithEvents cmdSortUp As System.Windows.Forms.Button
    Public WithEvents lstSortOrder As System.Windows.Forms.CheckedListBox
    Public WithEvents chkSortIndex As System.Windows.Forms.CheckBox
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
End Class
