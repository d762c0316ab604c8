<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PageIndexPropertyPage
    Inherits System.Windows.Forms.UserControl

    Public WithEvents Image2 As System.Windows.Forms.PictureBox
    Public WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents SSTabPageIndexProperties As System.Windows.Forms.TabControl
    Public WithEvents TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents optListingSourceGraphic As System.Windows.Forms.RadioButton
    Public WithEvents cmbLabelLayer As System.Windows.Forms.ComboBox
    Public WithEvents cmbAnnotationLayer As System.Windows.Forms.ComboBox
    Public WithEvents optListingSourceAnno As System.Windows.Forms.RadioButton
    Public WithEvents optListingSourceFeature As System.Windows.Forms.RadioButton
    Public WithEvents cmbIndexLayer As System.Windows.Forms.ComboBox
    Public WithEvents cmbDataFrame As System.Windows.Forms.ComboBox
    Public WithEvents cmbSelectionOptions As System.Windows.Forms.ComboBox
    Public WithEvents TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents SSTabColumnProps As System.Windows.Forms.TabControl
    Public WithEvents ILTabPage0 As System.Windows.Forms.TabPage
    Public WithEvents lblExpression As System.Windows.Forms.Label
    Public WithEvents cmdExpression As System.Windows.Forms.Button
    Public WithEvents txtExpression As System.Windows.Forms.TextBox
    Public WithEvents ILTabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents picColumnFont As System.Windows.Forms.PictureBox
    Public WithEvents cmdColumnFont As System.Windows.Forms.Button
    Public WithEvents cmbAlignment As System.Windows.Forms.ComboBox
    Public WithEvents cmdColumnFontToAll As System.Windows.Forms.Button
    Public WithEvents ILTabPage2 As System.Windows.Forms.TabPage
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents picBackgroundSymbol As System.Windows.Forms.PictureBox
    Public WithEvents cmdColumnBackgroundsymbol As System.Windows.Forms.Button
    Public WithEvents chkColumnBackground As System.Windows.Forms.CheckBox
    Public WithEvents picAlternateBackgroundSymbol As System.Windows.Forms.PictureBox
    Public WithEvents cmdAlternateBackgroundSymbol As System.Windows.Forms.Button
    Public WithEvents chkAlternateBackground As System.Windows.Forms.CheckBox
    Public WithEvents cmdBackgroundToAll As System.Windows.Forms.Button
    Public WithEvents ILTabPage3 As System.Windows.Forms.TabPage
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents txtColumnWidth As System.Windows.Forms.TextBox
    Public WithEvents txtTopMargin As System.Windows.Forms.TextBox
    Public WithEvents txtBottomMargin As System.Windows.Forms.TextBox
    Public WithEvents txtLeftMargin As System.Windows.Forms.TextBox

End Class
