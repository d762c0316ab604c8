Partial Class PageIndexPropertyPage
    Inherits System.Windows.Forms.UserControl

    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents Label1_0 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label36 As System.Windows.Forms.Label
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents Label37 As System.Windows.Forms.Label
    Public WithEvents Label39 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents chkMultipleColumnGroups As System.Windows.Forms.CheckBox
    Public WithEvents txtGroupSpacing As System.Windows.Forms.TextBox
    Public WithEvents chkCombineListings As System.Windows.Forms.CheckBox
    Public WithEvents Frame3 As System.Windows.Forms.Panel
    Public WithEvents txtCombineDelimeter As System.Windows.Forms.TextBox
    Public WithEvents optCombineListingsChar As System.Windows.Forms.RadioButton
    Public WithEvents optCombineListingsNewLine As System.Windows.Forms.RadioButton
    Public WithEvents chkClearRepeatingText As System.Windows.Forms.CheckBox
    Public WithEvents chkAddStartingBreak As System.Windows.Forms.CheckBox
    Public WithEvents chkCombineFirstAndLast As System.Windows.Forms.CheckBox
    Public WithEvents chkWrapText As System.Windows.Forms.CheckBox
    Public WithEvents chkIndexCenterOnly As System.Windows.Forms.CheckBox
    Public WithEvents chkAllowFrameExpansion As System.Windows.Forms.CheckBox
End Class
