Partial Class PageIndexPropertyPage

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PageIndexPropertyPage))
        Me.Image2 = New System.Windows.Forms.PictureBox
        Me.lblTitle = New System.Windows.Forms.Label
        Me.SSTabPageIndexProperties = New System.Windows.Forms.TabControl
        Me.TabPage0 = New System.Windows.Forms.TabPage
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.optListingSourceGraphic = New System.Windows.Forms.RadioButton
        Me.cmbLabelLayer = New System.Windows.Forms.ComboBox
        Me.cmbAnnotationLayer = New System.Windows.Forms.ComboBox
        Me.optListingSourceAnno = New System.Windows.Forms.RadioButton
        Me.optListingSourceFeature = New System.Windows.Forms.RadioButton
        Me.cmbIndexLayer = New System.Windows.Forms.ComboBox
        Me.cmbDataFrame = New System.Windows.Forms.ComboBox
        Me.cmbSelectionOptions = New System.Windows.Forms.ComboBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.SSTabColumnProps = New System.Windows.Forms.TabControl
        Me.ILTabPage0 = New System.Windows.Forms.TabPage
        Me.cmdExpression = New System.Windows.Forms.Button
        Me.lblExpression = New System.Windows.Forms.Label
        Me.txtExpression = New System.Windows.Forms.TextBox
        Me.ILTabPage1 = New System.Windows.Forms.TabPage
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.picColumnFont = New System.Windows.Forms.PictureBox
        Me.cmdColumnFont = New System.Windows.Forms.Button
        Me.cmbAlignment = New System.Windows.Forms.ComboBox
        Me.cmdColumnFontToAll = New System.Windows.Forms.Button
        Me.ILTabPage2 = New System.Windows.Forms.TabPage
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.picBackgroundSymbol = New System.Windows.Forms.PictureBox
        Me.cmdColumnBackgroundsymbol = New System.Windows.Forms.Button
        Me.chkColumnBackground = New System.Windows.Forms.CheckBox
        Me.picAlternateBackgroundSymbol = New System.Windows.Forms.PictureBox
        Me.cmdAlternateBackgroundSymbol = New System.Windows.Forms.Button
        Me.chkAlternateBackground = New System.Windows.Forms.CheckBox
        Me.cmdBackgroundToAll = New System.Windows.Forms.Button
        Me.ILTabPage3 = New System.Windows.Forms.TabPage
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.txtColumnWidth = New System.Windows.Forms.TextBox
        Me.txtTopMargin = New System.Windows.Forms.TextBox
        Me.txtBottomMargin = New System.Windows.Forms.TextBox
        Me.txtLeftMargin = New System.Windows.Forms.TextBox
        Me.txtRightMargin = New System.Windows.Forms.TextBox
        Me.cmdMarginsToAll = New System.Windows.Forms.Button
        Me.ILTabPage4 = New System.Windows.Forms.TabPage
        Me.cmdBreakFont = New System.Windows.Forms.Button
        Me.picBreakFont = New System.Windows.Forms.PictureBox
        Me.txtBreakSpacing = New System.Windows.Forms.TextBox
        Me.chkMissingHeaders = New System.Windows.Forms.CheckBox
        Me.chkBreakHeader = New System.Windows.Forms.CheckBox
        Me.chkBreakColumn = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.ILTabPage5 = New System.Windows.Forms.TabPage
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.chkDisplayTitle = New System.Windows.Forms.CheckBox
        Me.txtColumnTitle = New System.Windows.Forms.TextBox
        Me.picTitleFont = New System.Windows.Forms.PictureBox
        Me.cmdTitleFont = New System.Windows.Forms.Button
        Me.picTitleBackground = New System.Windows.Forms.PictureBox
        Me.cmdTitleBackground = New System.Windows.Forms.Button
        Me.cmbTitleAlignment = New System.Windows.Forms.ComboBox
        Me.cmdTitleSymbolsToAll = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.lstListingColumns = New System.Windows.Forms.ListBox
        Me.cmdRename = New System.Windows.Forms.Button
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Frame2 = New System.Windows.Forms.Panel
        Me.OptDisplayDirectionLtoR = New System.Windows.Forms.RadioButton
        Me.OptDisplayDirectionRtoL = New System.Windows.Forms.RadioButton
        Me.Label38 = New System.Windows.Forms.Label
        Me.lstDisplayOrder = New System.Windows.Forms.ListBox
        Me.cmdOrderUp = New System.Windows.Forms.Button
        Me.cmdOrderDown = New System.Windows.Forms.Button
        Me.cmdOrderTop = New System.Windows.Forms.Button
        Me.cmdOrderBottom = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.Panel
        Me.OptSortOrderDescending = New System.Windows.Forms.RadioButton
        Me.OptSortOrderAscending = New System.Windows.Forms.RadioButton
        Me.cmdSortBottom = New System.Windows.Forms.Button
        Me.cmdSortTop = New System.Windows.Forms.Button
        Me.cmdSortDown = New System.Windows.Forms.Button
        Me.cmdSortUp = New System.Windows.Forms.Button
        Me.lstSortOrder = New System.Windows.Forms.CheckedListBox
        Me.chkSortIndex = New System.Windows.Forms.CheckBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Label1_0 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkMultipleColumnGroups = New System.Windows.Forms.CheckBox
        Me.txtGroupSpacing = New System.Windows.Forms.TextBox
        Me.chkCombineListings = New System.Windows.Forms.CheckBox
        Me.Frame3 = New System.Windows.Forms.Panel
        Me.txtCombineDelimeter = New System.Windows.Forms.TextBox
        Me.optCombineListingsChar = New System.Windows.Forms.RadioButton
        Me.optCombineListingsNewLine = New System.Windows.Forms.RadioButton
        Me.chkClearRepeatingText = New System.Windows.Forms.CheckBox
        Me.chkAddStartingBreak = New System.Windows.Forms.CheckBox
        Me.chkCombineFirstAndLast = New System.Windows.Forms.CheckBox
        Me.chkWrapText = New System.Windows.Forms.CheckBox
        Me.chkIndexCenterOnly = New System.Windows.Forms.CheckBox
        Me.chkAllowFrameExpansion = New System.Windows.Forms.CheckBox
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTabPageIndexProperties.SuspendLayout()
        Me.TabPage0.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SSTabColumnProps.SuspendLayout()
        Me.ILTabPage0.SuspendLayout()
        Me.ILTabPage1.SuspendLayout()
        CType(Me.picColumnFont, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ILTabPage2.SuspendLayout()
        CType(Me.picBackgroundSymbol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAlternateBackgroundSymbol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ILTabPage3.SuspendLayout()
        Me.ILTabPage4.SuspendLayout()
        CType(Me.picBreakFont, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ILTabPage5.SuspendLayout()
        CType(Me.picTitleFont, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTitleBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Image2
        '
        Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
        Me.Image2.Location = New System.Drawing.Point(8, 7)
        Me.Image2.Name = "Image2"
        Me.Image2.Size = New System.Drawing.Size(16, 16)
        Me.Image2.TabIndex = 14
        Me.Image2.TabStop = False
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitle.Location = New System.Drawing.Point(30, 7)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTitle.Size = New System.Drawing.Size(144, 17)
        Me.lblTitle.TabIndex = 13
        Me.lblTitle.Text = "Page Index Properties"
        '
        'SSTabPageIndexProperties
        '
        Me.SSTabPageIndexProperties.Controls.Add(Me.TabPage0)
        Me.SSTabPageIndexProperties.Controls.Add(Me.TabPage1)
        Me.SSTabPageIndexProperties.Controls.Add(Me.TabPage2)
        Me.SSTabPageIndexProperties.Controls.Add(Me.TabPage3)
        Me.SSTabPageIndexProperties.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTabPageIndexProperties.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTabPageIndexProperties.Location = New System.Drawing.Point(8, 29)
        Me.SSTabPageIndexProperties.Name = "SSTabPageIndexProperties"
        Me.SSTabPageIndexProperties.SelectedIndex = 0
        Me.SSTabPageIndexProperties.Size = New System.Drawing.Size(463, 501)
        Me.SSTabPageIndexProperties.TabIndex = 15
        '
        'TabPage0
        '
        Me.TabPage0.Controls.Add(Me.Label20)
        Me.TabPage0.Controls.Add(Me.Label3)
        Me.TabPage0.Controls.Add(Me.Label5)
        Me.TabPage0.Controls.Add(Me.Label10)
        Me.TabPage0.Controls.Add(Me.Label7)
        Me.TabPage0.Controls.Add(Me.Label11)
        Me.TabPage0.Controls.Add(Me.Label12)
        Me.TabPage0.Controls.Add(Me.Label32)
        Me.TabPage0.Controls.Add(Me.Label33)
        Me.TabPage0.Controls.Add(Me.optListingSourceGraphic)
        Me.TabPage0.Controls.Add(Me.cmbLabelLayer)
        Me.TabPage0.Controls.Add(Me.cmbAnnotationLayer)
        Me.TabPage0.Controls.Add(Me.optListingSourceAnno)
        Me.TabPage0.Controls.Add(Me.optListingSourceFeature)
        Me.TabPage0.Controls.Add(Me.cmbIndexLayer)
        Me.TabPage0.Controls.Add(Me.cmbDataFrame)
        Me.TabPage0.Controls.Add(Me.cmbSelectionOptions)
        Me.TabPage0.Location = New System.Drawing.Point(4, 22)
        Me.TabPage0.Name = "TabPage0"
        Me.TabPage0.Size = New System.Drawing.Size(455, 475)
        Me.TabPage0.TabIndex = 0
        Me.TabPage0.Text = "Index Source"
        Me.TabPage0.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(10, 10)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(433, 66)
        Me.Label20.TabIndex = 10
        Me.Label20.Text = resources.GetString("Label20.Text")
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(42, 327)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(401, 17)
        Me.Label3.TabIndex = 93
        Me.Label3.Text = "NOTE: Labels that ArcGIS generates on the fly for a layer can not be indexed."
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(42, 170)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(401, 26)
        Me.Label5.TabIndex = 94
        Me.Label5.Text = "Listing text will come from the layer's table using an expression."
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(42, 244)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(401, 17)
        Me.Label10.TabIndex = 95
        Me.Label10.Text = "Listing text will be the annotation label text."
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(42, 310)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(401, 17)
        Me.Label7.TabIndex = 96
        Me.Label7.Text = "Listing text will be the annotation label text."
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(10, 76)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(161, 17)
        Me.Label11.TabIndex = 97
        Me.Label11.Text = "Select Map:"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(10, 385)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(161, 17)
        Me.Label12.TabIndex = 102
        Me.Label12.Text = "Index Features That:"
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.Color.Transparent
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label32.Location = New System.Drawing.Point(10, 430)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(433, 17)
        Me.Label32.TabIndex = 103
        Me.Label32.Text = "NOTE: Index polygon options only apply if selected data frame is a map series fra" & _
            "me."
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.Color.Transparent
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label33.Location = New System.Drawing.Point(10, 348)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(433, 33)
        Me.Label33.TabIndex = 104
        Me.Label33.Text = "You may select to index only those features that are entirely within the visible " & _
            "extent of the map or to include features that are partially visible as well."
        '
        'optListingSourceGraphic
        '
        Me.optListingSourceGraphic.BackColor = System.Drawing.Color.Transparent
        Me.optListingSourceGraphic.Cursor = System.Windows.Forms.Cursors.Default
        Me.optListingSourceGraphic.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optListingSourceGraphic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optListingSourceGraphic.Location = New System.Drawing.Point(26, 263)
        Me.optListingSourceGraphic.Name = "optListingSourceGraphic"
        Me.optListingSourceGraphic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optListingSourceGraphic.Size = New System.Drawing.Size(377, 21)
        Me.optListingSourceGraphic.TabIndex = 86
        Me.optListingSourceGraphic.TabStop = True
        Me.optListingSourceGraphic.Text = "Create listings from annotation group (labels stored in MXD):"
        Me.optListingSourceGraphic.UseVisualStyleBackColor = False
        '
        'cmbLabelLayer
        '
        Me.cmbLabelLayer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLabelLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLabelLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLabelLayer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLabelLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLabelLayer.Location = New System.Drawing.Point(42, 287)
        Me.cmbLabelLayer.Name = "cmbLabelLayer"
        Me.cmbLabelLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLabelLayer.Size = New System.Drawing.Size(393, 22)
        Me.cmbLabelLayer.TabIndex = 87
        '
        'cmbAnnotationLayer
        '
        Me.cmbAnnotationLayer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAnnotationLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAnnotationLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnnotationLayer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAnnotationLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAnnotationLayer.Location = New System.Drawing.Point(42, 220)
        Me.cmbAnnotationLayer.Name = "cmbAnnotationLayer"
        Me.cmbAnnotationLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAnnotationLayer.Size = New System.Drawing.Size(393, 22)
        Me.cmbAnnotationLayer.TabIndex = 88
        '
        'optListingSourceAnno
        '
        Me.optListingSourceAnno.BackColor = System.Drawing.Color.Transparent
        Me.optListingSourceAnno.Cursor = System.Windows.Forms.Cursors.Default
        Me.optListingSourceAnno.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optListingSourceAnno.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optListingSourceAnno.Location = New System.Drawing.Point(26, 199)
        Me.optListingSourceAnno.Name = "optListingSourceAnno"
        Me.optListingSourceAnno.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optListingSourceAnno.Size = New System.Drawing.Size(409, 17)
        Me.optListingSourceAnno.TabIndex = 89
        Me.optListingSourceAnno.TabStop = True
        Me.optListingSourceAnno.Text = "Create listings from CAD/Coverage/GeoDatabase annotation Layer:"
        Me.optListingSourceAnno.UseVisualStyleBackColor = False
        '
        'optListingSourceFeature
        '
        Me.optListingSourceFeature.BackColor = System.Drawing.Color.Transparent
        Me.optListingSourceFeature.Cursor = System.Windows.Forms.Cursors.Default
        Me.optListingSourceFeature.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optListingSourceFeature.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optListingSourceFeature.Location = New System.Drawing.Point(26, 124)
        Me.optListingSourceFeature.Name = "optListingSourceFeature"
        Me.optListingSourceFeature.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optListingSourceFeature.Size = New System.Drawing.Size(401, 17)
        Me.optListingSourceFeature.TabIndex = 90
        Me.optListingSourceFeature.TabStop = True
        Me.optListingSourceFeature.Text = "Create listings from geographic features in layer: "
        Me.optListingSourceFeature.UseVisualStyleBackColor = False
        '
        'cmbIndexLayer
        '
        Me.cmbIndexLayer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbIndexLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbIndexLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndexLayer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbIndexLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbIndexLayer.Location = New System.Drawing.Point(42, 145)
        Me.cmbIndexLayer.Name = "cmbIndexLayer"
        Me.cmbIndexLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbIndexLayer.Size = New System.Drawing.Size(393, 22)
        Me.cmbIndexLayer.TabIndex = 91
        '
        'cmbDataFrame
        '
        Me.cmbDataFrame.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDataFrame.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDataFrame.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataFrame.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDataFrame.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDataFrame.Location = New System.Drawing.Point(10, 95)
        Me.cmbDataFrame.Name = "cmbDataFrame"
        Me.cmbDataFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDataFrame.Size = New System.Drawing.Size(425, 22)
        Me.cmbDataFrame.TabIndex = 92
        '
        'cmbSelectionOptions
        '
        Me.cmbSelectionOptions.BackColor = System.Drawing.SystemColors.Window
        Me.cmbSelectionOptions.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbSelectionOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectionOptions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSelectionOptions.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbSelectionOptions.Location = New System.Drawing.Point(10, 403)
        Me.cmbSelectionOptions.Name = "cmbSelectionOptions"
        Me.cmbSelectionOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbSelectionOptions.Size = New System.Drawing.Size(425, 22)
        Me.cmbSelectionOptions.TabIndex = 101
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SSTabColumnProps)
        Me.TabPage1.Controls.Add(Me.cmdAdd)
        Me.TabPage1.Controls.Add(Me.cmdRemove)
        Me.TabPage1.Controls.Add(Me.lstListingColumns)
        Me.TabPage1.Controls.Add(Me.cmdRename)
        Me.TabPage1.Controls.Add(Me.Label21)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(455, 475)
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "Index Layout"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SSTabColumnProps
        '
        Me.SSTabColumnProps.Controls.Add(Me.ILTabPage0)
        Me.SSTabColumnProps.Controls.Add(Me.ILTabPage1)
        Me.SSTabColumnProps.Controls.Add(Me.ILTabPage2)
        Me.SSTabColumnProps.Controls.Add(Me.ILTabPage3)
        Me.SSTabColumnProps.Controls.Add(Me.ILTabPage4)
        Me.SSTabColumnProps.Controls.Add(Me.ILTabPage5)
        Me.SSTabColumnProps.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTabColumnProps.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTabColumnProps.Location = New System.Drawing.Point(13, 244)
        Me.SSTabColumnProps.Name = "SSTabColumnProps"
        Me.SSTabColumnProps.SelectedIndex = 0
        Me.SSTabColumnProps.Size = New System.Drawing.Size(417, 207)
        Me.SSTabColumnProps.TabIndex = 11
        '
        'ILTabPage0
        '
        Me.ILTabPage0.Controls.Add(Me.cmdExpression)
        Me.ILTabPage0.Controls.Add(Me.lblExpression)
        Me.ILTabPage0.Controls.Add(Me.txtExpression)
        Me.ILTabPage0.Location = New System.Drawing.Point(4, 22)
        Me.ILTabPage0.Name = "ILTabPage0"
        Me.ILTabPage0.Size = New System.Drawing.Size(409, 181)
        Me.ILTabPage0.TabIndex = 0
        Me.ILTabPage0.Text = "Column Text"
        Me.ILTabPage0.UseVisualStyleBackColor = True
        '
        'cmdExpression
        '
        Me.cmdExpression.BackColor = System.Drawing.Color.Transparent
        Me.cmdExpression.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExpression.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExpression.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExpression.Location = New System.Drawing.Point(316, 30)
        Me.cmdExpression.Name = "cmdExpression"
        Me.cmdExpression.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExpression.Size = New System.Drawing.Size(85, 23)
        Me.cmdExpression.TabIndex = 14
        Me.cmdExpression.Text = "Expression..."
        Me.cmdExpression.UseVisualStyleBackColor = False
        '
        'lblExpression
        '
        Me.lblExpression.BackColor = System.Drawing.Color.Transparent
        Me.lblExpression.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExpression.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExpression.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExpression.Location = New System.Drawing.Point(10, 10)
        Me.lblExpression.Name = "lblExpression"
        Me.lblExpression.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExpression.Size = New System.Drawing.Size(257, 17)
        Me.lblExpression.TabIndex = 13
        Me.lblExpression.Text = "Compose column text using expression:"
        '
        'txtExpression
        '
        Me.txtExpression.AcceptsReturn = True
        Me.txtExpression.BackColor = System.Drawing.SystemColors.Window
        Me.txtExpression.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtExpression.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExpression.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtExpression.Location = New System.Drawing.Point(13, 30)
        Me.txtExpression.MaxLength = 0
        Me.txtExpression.Multiline = True
        Me.txtExpression.Name = "txtExpression"
        Me.txtExpression.ReadOnly = True
        Me.txtExpression.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtExpression.Size = New System.Drawing.Size(297, 120)
        Me.txtExpression.TabIndex = 15
        '
        'ILTabPage1
        '
        Me.ILTabPage1.Controls.Add(Me.Label16)
        Me.ILTabPage1.Controls.Add(Me.Label31)
        Me.ILTabPage1.Controls.Add(Me.picColumnFont)
        Me.ILTabPage1.Controls.Add(Me.cmdColumnFont)
        Me.ILTabPage1.Controls.Add(Me.cmbAlignment)
        Me.ILTabPage1.Controls.Add(Me.cmdColumnFontToAll)
        Me.ILTabPage1.Location = New System.Drawing.Point(4, 22)
        Me.ILTabPage1.Name = "ILTabPage1"
        Me.ILTabPage1.Size = New System.Drawing.Size(409, 181)
        Me.ILTabPage1.TabIndex = 1
        Me.ILTabPage1.Text = "Font"
        Me.ILTabPage1.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(10, 10)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(104, 17)
        Me.Label16.TabIndex = 34
        Me.Label16.Text = "Column font:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.Color.Transparent
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label31.Location = New System.Drawing.Point(4, 98)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(105, 17)
        Me.Label31.TabIndex = 78
        Me.Label31.Text = "Alignment:"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'picColumnFont
        '
        Me.picColumnFont.BackColor = System.Drawing.SystemColors.Window
        Me.picColumnFont.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picColumnFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.picColumnFont.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picColumnFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picColumnFont.Location = New System.Drawing.Point(116, 10)
        Me.picColumnFont.Name = "picColumnFont"
        Me.picColumnFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picColumnFont.Size = New System.Drawing.Size(113, 81)
        Me.picColumnFont.TabIndex = 30
        Me.picColumnFont.TabStop = False
        '
        'cmdColumnFont
        '
        Me.cmdColumnFont.BackColor = System.Drawing.Color.Transparent
        Me.cmdColumnFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdColumnFont.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdColumnFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdColumnFont.Location = New System.Drawing.Point(236, 10)
        Me.cmdColumnFont.Name = "cmdColumnFont"
        Me.cmdColumnFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdColumnFont.Size = New System.Drawing.Size(69, 23)
        Me.cmdColumnFont.TabIndex = 31
        Me.cmdColumnFont.Text = "Symbol..."
        Me.cmdColumnFont.UseVisualStyleBackColor = False
        '
        'cmbAlignment
        '
        Me.cmbAlignment.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAlignment.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAlignment.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAlignment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAlignment.Location = New System.Drawing.Point(116, 98)
        Me.cmbAlignment.Name = "cmbAlignment"
        Me.cmbAlignment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAlignment.Size = New System.Drawing.Size(113, 22)
        Me.cmbAlignment.TabIndex = 77
        '
        'cmdColumnFontToAll
        '
        Me.cmdColumnFontToAll.BackColor = System.Drawing.Color.Transparent
        Me.cmdColumnFontToAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdColumnFontToAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdColumnFontToAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdColumnFontToAll.Location = New System.Drawing.Point(222, 145)
        Me.cmdColumnFontToAll.Name = "cmdColumnFontToAll"
        Me.cmdColumnFontToAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdColumnFontToAll.Size = New System.Drawing.Size(165, 23)
        Me.cmdColumnFontToAll.TabIndex = 110
        Me.cmdColumnFontToAll.Text = "Apply Symbol To All Columns"
        Me.cmdColumnFontToAll.UseVisualStyleBackColor = False
        '
        'ILTabPage2
        '
        Me.ILTabPage2.Controls.Add(Me.Label17)
        Me.ILTabPage2.Controls.Add(Me.Label22)
        Me.ILTabPage2.Controls.Add(Me.picBackgroundSymbol)
        Me.ILTabPage2.Controls.Add(Me.cmdColumnBackgroundsymbol)
        Me.ILTabPage2.Controls.Add(Me.chkColumnBackground)
        Me.ILTabPage2.Controls.Add(Me.picAlternateBackgroundSymbol)
        Me.ILTabPage2.Controls.Add(Me.cmdAlternateBackgroundSymbol)
        Me.ILTabPage2.Controls.Add(Me.chkAlternateBackground)
        Me.ILTabPage2.Controls.Add(Me.cmdBackgroundToAll)
        Me.ILTabPage2.Location = New System.Drawing.Point(4, 22)
        Me.ILTabPage2.Name = "ILTabPage2"
        Me.ILTabPage2.Size = New System.Drawing.Size(409, 181)
        Me.ILTabPage2.TabIndex = 2
        Me.ILTabPage2.Text = "Background"
        Me.ILTabPage2.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(44, 57)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(97, 17)
        Me.Label17.TabIndex = 41
        Me.Label17.Text = "Background:"
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(220, 57)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(147, 17)
        Me.Label22.TabIndex = 42
        Me.Label22.Text = "Alternate Background:"
        '
        'picBackgroundSymbol
        '
        Me.picBackgroundSymbol.BackColor = System.Drawing.SystemColors.Window
        Me.picBackgroundSymbol.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picBackgroundSymbol.Cursor = System.Windows.Forms.Cursors.Default
        Me.picBackgroundSymbol.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picBackgroundSymbol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picBackgroundSymbol.Location = New System.Drawing.Point(44, 73)
        Me.picBackgroundSymbol.Name = "picBackgroundSymbol"
        Me.picBackgroundSymbol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picBackgroundSymbol.Size = New System.Drawing.Size(89, 57)
        Me.picBackgroundSymbol.TabIndex = 35
        Me.picBackgroundSymbol.TabStop = False
        '
        'cmdColumnBackgroundsymbol
        '
        Me.cmdColumnBackgroundsymbol.BackColor = System.Drawing.Color.Transparent
        Me.cmdColumnBackgroundsymbol.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdColumnBackgroundsymbol.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdColumnBackgroundsymbol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdColumnBackgroundsymbol.Location = New System.Drawing.Point(140, 73)
        Me.cmdColumnBackgroundsymbol.Name = "cmdColumnBackgroundsymbol"
        Me.cmdColumnBackgroundsymbol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdColumnBackgroundsymbol.Size = New System.Drawing.Size(69, 23)
        Me.cmdColumnBackgroundsymbol.TabIndex = 36
        Me.cmdColumnBackgroundsymbol.Text = "Symbol..."
        Me.cmdColumnBackgroundsymbol.UseVisualStyleBackColor = False
        '
        'chkColumnBackground
        '
        Me.chkColumnBackground.BackColor = System.Drawing.Color.Transparent
        Me.chkColumnBackground.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkColumnBackground.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkColumnBackground.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkColumnBackground.Location = New System.Drawing.Point(10, 10)
        Me.chkColumnBackground.Name = "chkColumnBackground"
        Me.chkColumnBackground.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkColumnBackground.Size = New System.Drawing.Size(225, 17)
        Me.chkColumnBackground.TabIndex = 37
        Me.chkColumnBackground.Text = "Color column background"
        Me.chkColumnBackground.UseVisualStyleBackColor = False
        '
        'picAlternateBackgroundSymbol
        '
        Me.picAlternateBackgroundSymbol.BackColor = System.Drawing.SystemColors.Window
        Me.picAlternateBackgroundSymbol.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picAlternateBackgroundSymbol.Cursor = System.Windows.Forms.Cursors.Default
        Me.picAlternateBackgroundSymbol.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picAlternateBackgroundSymbol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAlternateBackgroundSymbol.Location = New System.Drawing.Point(220, 73)
        Me.picAlternateBackgroundSymbol.Name = "picAlternateBackgroundSymbol"
        Me.picAlternateBackgroundSymbol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picAlternateBackgroundSymbol.Size = New System.Drawing.Size(89, 57)
        Me.picAlternateBackgroundSymbol.TabIndex = 38
        Me.picAlternateBackgroundSymbol.TabStop = False
        '
        'cmdAlternateBackgroundSymbol
        '
        Me.cmdAlternateBackgroundSymbol.BackColor = System.Drawing.Color.Transparent
        Me.cmdAlternateBackgroundSymbol.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAlternateBackgroundSymbol.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAlternateBackgroundSymbol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAlternateBackgroundSymbol.Location = New System.Drawing.Point(316, 73)
        Me.cmdAlternateBackgroundSymbol.Name = "cmdAlternateBackgroundSymbol"
        Me.cmdAlternateBackgroundSymbol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAlternateBackgroundSymbol.Size = New System.Drawing.Size(69, 23)
        Me.cmdAlternateBackgroundSymbol.TabIndex = 39
        Me.cmdAlternateBackgroundSymbol.Text = "Symbol..."
        Me.cmdAlternateBackgroundSymbol.UseVisualStyleBackColor = False
        '
        'chkAlternateBackground
        '
        Me.chkAlternateBackground.BackColor = System.Drawing.Color.Transparent
        Me.chkAlternateBackground.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAlternateBackground.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAlternateBackground.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAlternateBackground.Location = New System.Drawing.Point(28, 33)
        Me.chkAlternateBackground.Name = "chkAlternateBackground"
        Me.chkAlternateBackground.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAlternateBackground.Size = New System.Drawing.Size(305, 17)
        Me.chkAlternateBackground.TabIndex = 40
        Me.chkAlternateBackground.Text = "Use alternating background symbols"
        Me.chkAlternateBackground.UseVisualStyleBackColor = False
        '
        'cmdBackgroundToAll
        '
        Me.cmdBackgroundToAll.BackColor = System.Drawing.Color.Transparent
        Me.cmdBackgroundToAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBackgroundToAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBackgroundToAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBackgroundToAll.Location = New System.Drawing.Point(222, 145)
        Me.cmdBackgroundToAll.Name = "cmdBackgroundToAll"
        Me.cmdBackgroundToAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBackgroundToAll.Size = New System.Drawing.Size(165, 23)
        Me.cmdBackgroundToAll.TabIndex = 111
        Me.cmdBackgroundToAll.Text = "Apply Settings To All Columns"
        Me.cmdBackgroundToAll.UseVisualStyleBackColor = False
        '
        'ILTabPage3
        '
        Me.ILTabPage3.Controls.Add(Me.Label23)
        Me.ILTabPage3.Controls.Add(Me.Label24)
        Me.ILTabPage3.Controls.Add(Me.Label25)
        Me.ILTabPage3.Controls.Add(Me.Label26)
        Me.ILTabPage3.Controls.Add(Me.Label27)
        Me.ILTabPage3.Controls.Add(Me.Label28)
        Me.ILTabPage3.Controls.Add(Me.txtColumnWidth)
        Me.ILTabPage3.Controls.Add(Me.txtTopMargin)
        Me.ILTabPage3.Controls.Add(Me.txtBottomMargin)
        Me.ILTabPage3.Controls.Add(Me.txtLeftMargin)
        Me.ILTabPage3.Controls.Add(Me.txtRightMargin)
        Me.ILTabPage3.Controls.Add(Me.cmdMarginsToAll)
        Me.ILTabPage3.Location = New System.Drawing.Point(4, 22)
        Me.ILTabPage3.Name = "ILTabPage3"
        Me.ILTabPage3.Size = New System.Drawing.Size(409, 181)
        Me.ILTabPage3.TabIndex = 3
        Me.ILTabPage3.Text = "Size/Margins"
        Me.ILTabPage3.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.Location = New System.Drawing.Point(10, 10)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(100, 17)
        Me.Label23.TabIndex = 44
        Me.Label23.Text = "Column Width:"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label24.Location = New System.Drawing.Point(32, 34)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(76, 17)
        Me.Label24.TabIndex = 45
        Me.Label24.Text = "Margins:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label25.Location = New System.Drawing.Point(63, 78)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(49, 17)
        Me.Label25.TabIndex = 46
        Me.Label25.Text = "Bottom:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label26.Location = New System.Drawing.Point(63, 54)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(49, 17)
        Me.Label26.TabIndex = 47
        Me.Label26.Text = "Top:"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label27.Location = New System.Drawing.Point(63, 102)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(49, 17)
        Me.Label27.TabIndex = 48
        Me.Label27.Text = "Left:"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label28.Location = New System.Drawing.Point(63, 126)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(49, 17)
        Me.Label28.TabIndex = 49
        Me.Label28.Text = "Right:"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtColumnWidth
        '
        Me.txtColumnWidth.AcceptsReturn = True
        Me.txtColumnWidth.BackColor = System.Drawing.SystemColors.Window
        Me.txtColumnWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtColumnWidth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtColumnWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtColumnWidth.Location = New System.Drawing.Point(114, 10)
        Me.txtColumnWidth.MaxLength = 0
        Me.txtColumnWidth.Name = "txtColumnWidth"
        Me.txtColumnWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtColumnWidth.Size = New System.Drawing.Size(65, 20)
        Me.txtColumnWidth.TabIndex = 43
        '
        'txtTopMargin
        '
        Me.txtTopMargin.AcceptsReturn = True
        Me.txtTopMargin.BackColor = System.Drawing.SystemColors.Window
        Me.txtTopMargin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTopMargin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTopMargin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTopMargin.Location = New System.Drawing.Point(114, 54)
        Me.txtTopMargin.MaxLength = 0
        Me.txtTopMargin.Name = "txtTopMargin"
        Me.txtTopMargin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTopMargin.Size = New System.Drawing.Size(65, 20)
        Me.txtTopMargin.TabIndex = 50
        '
        'txtBottomMargin
        '
        Me.txtBottomMargin.AcceptsReturn = True
        Me.txtBottomMargin.BackColor = System.Drawing.SystemColors.Window
        Me.txtBottomMargin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBottomMargin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBottomMargin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBottomMargin.Location = New System.Drawing.Point(114, 78)
        Me.txtBottomMargin.MaxLength = 0
        Me.txtBottomMargin.Name = "txtBottomMargin"
        Me.txtBottomMargin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBottomMargin.Size = New System.Drawing.Size(65, 20)
        Me.txtBottomMargin.TabIndex = 51
        '
        'txtLeftMargin
        '
        Me.txtLeftMargin.AcceptsReturn = True
        Me.txtLeftMargin.BackColor = System.Drawing.SystemColors.Window
        Me.txtLeftMargin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLeftMargin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLeftMargin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLeftMargin.Location = New System.Drawing.Point(114, 102)
        Me.txtLeftMargin.MaxLength = 0
        Me.txtLeftMargin.Name = "txtLeftMargin"
        Me.txtLeftMargin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLeftMargin.Size = New System.Drawing.Size(65, 20)
        Me.txtLeftMargin.TabIndex = 52
        '
        'txtRightMargin
        '
        Me.txtRightMargin.AcceptsReturn = True
        Me.txtRightMargin.BackColor = System.Drawing.SystemColors.Window
        Me.txtRightMargin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRightMargin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRightMargin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRightMargin.Location = New System.Drawing.Point(114, 126)
        Me.txtRightMargin.MaxLength = 0
        Me.txtRightMargin.Name = "txtRightMargin"
        Me.txtRightMargin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRightMargin.Size = New System.Drawing.Size(65, 20)
        Me.txtRightMargin.TabIndex = 53
        '
        'cmdMarginsToAll
        '
        Me.cmdMarginsToAll.BackColor = System.Drawing.Color.Transparent
        Me.cmdMarginsToAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMarginsToAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMarginsToAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMarginsToAll.Location = New System.Drawing.Point(222, 145)
        Me.cmdMarginsToAll.Name = "cmdMarginsToAll"
        Me.cmdMarginsToAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMarginsToAll.Size = New System.Drawing.Size(165, 23)
        Me.cmdMarginsToAll.TabIndex = 112
        Me.cmdMarginsToAll.Text = "Apply Margins To All Columns"
        Me.cmdMarginsToAll.UseVisualStyleBackColor = False
        '
        'ILTabPage4
        '
        Me.ILTabPage4.Controls.Add(Me.cmdBreakFont)
        Me.ILTabPage4.Controls.Add(Me.picBreakFont)
        Me.ILTabPage4.Controls.Add(Me.txtBreakSpacing)
        Me.ILTabPage4.Controls.Add(Me.chkMissingHeaders)
        Me.ILTabPage4.Controls.Add(Me.chkBreakHeader)
        Me.ILTabPage4.Controls.Add(Me.chkBreakColumn)
        Me.ILTabPage4.Controls.Add(Me.Label2)
        Me.ILTabPage4.Controls.Add(Me.Label14)
        Me.ILTabPage4.Location = New System.Drawing.Point(4, 22)
        Me.ILTabPage4.Name = "ILTabPage4"
        Me.ILTabPage4.Size = New System.Drawing.Size(409, 181)
        Me.ILTabPage4.TabIndex = 4
        Me.ILTabPage4.Text = "Column Break"
        Me.ILTabPage4.UseVisualStyleBackColor = True
        '
        'cmdBreakFont
        '
        Me.cmdBreakFont.BackColor = System.Drawing.Color.Transparent
        Me.cmdBreakFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBreakFont.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBreakFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBreakFont.Location = New System.Drawing.Point(330, 65)
        Me.cmdBreakFont.Name = "cmdBreakFont"
        Me.cmdBreakFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBreakFont.Size = New System.Drawing.Size(69, 23)
        Me.cmdBreakFont.TabIndex = 29
        Me.cmdBreakFont.Text = "Symbol..."
        Me.cmdBreakFont.UseVisualStyleBackColor = False
        '
        'picBreakFont
        '
        Me.picBreakFont.BackColor = System.Drawing.SystemColors.Window
        Me.picBreakFont.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picBreakFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.picBreakFont.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picBreakFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picBreakFont.Location = New System.Drawing.Point(242, 65)
        Me.picBreakFont.Name = "picBreakFont"
        Me.picBreakFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picBreakFont.Size = New System.Drawing.Size(84, 73)
        Me.picBreakFont.TabIndex = 28
        Me.picBreakFont.TabStop = False
        '
        'txtBreakSpacing
        '
        Me.txtBreakSpacing.AcceptsReturn = True
        Me.txtBreakSpacing.BackColor = System.Drawing.SystemColors.Window
        Me.txtBreakSpacing.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBreakSpacing.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBreakSpacing.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBreakSpacing.Location = New System.Drawing.Point(242, 33)
        Me.txtBreakSpacing.MaxLength = 0
        Me.txtBreakSpacing.Name = "txtBreakSpacing"
        Me.txtBreakSpacing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBreakSpacing.Size = New System.Drawing.Size(84, 20)
        Me.txtBreakSpacing.TabIndex = 26
        '
        'chkMissingHeaders
        '
        Me.chkMissingHeaders.BackColor = System.Drawing.Color.Transparent
        Me.chkMissingHeaders.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMissingHeaders.Enabled = False
        Me.chkMissingHeaders.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMissingHeaders.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMissingHeaders.Location = New System.Drawing.Point(10, 129)
        Me.chkMissingHeaders.Name = "chkMissingHeaders"
        Me.chkMissingHeaders.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMissingHeaders.Size = New System.Drawing.Size(251, 25)
        Me.chkMissingHeaders.TabIndex = 25
        Me.chkMissingHeaders.Text = "Include headings for missing letters"
        Me.chkMissingHeaders.UseVisualStyleBackColor = False
        Me.chkMissingHeaders.Visible = False
        '
        'chkBreakHeader
        '
        Me.chkBreakHeader.BackColor = System.Drawing.Color.Transparent
        Me.chkBreakHeader.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkBreakHeader.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBreakHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBreakHeader.Location = New System.Drawing.Point(10, 57)
        Me.chkBreakHeader.Name = "chkBreakHeader"
        Me.chkBreakHeader.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkBreakHeader.Size = New System.Drawing.Size(240, 25)
        Me.chkBreakHeader.TabIndex = 24
        Me.chkBreakHeader.Text = "Place new letter heading after break"
        Me.chkBreakHeader.UseVisualStyleBackColor = False
        '
        'chkBreakColumn
        '
        Me.chkBreakColumn.BackColor = System.Drawing.Color.Transparent
        Me.chkBreakColumn.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkBreakColumn.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBreakColumn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBreakColumn.Location = New System.Drawing.Point(10, 10)
        Me.chkBreakColumn.Name = "chkBreakColumn"
        Me.chkBreakColumn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkBreakColumn.Size = New System.Drawing.Size(345, 25)
        Me.chkBreakColumn.TabIndex = 23
        Me.chkBreakColumn.Text = "Break column listings when first letter changes.  "
        Me.chkBreakColumn.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(163, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(80, 17)
        Me.Label2.TabIndex = 65
        Me.Label2.Text = "Spacing:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(330, 34)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(33, 17)
        Me.Label14.TabIndex = 27
        Me.Label14.Text = "pts"
        Me.Label14.Visible = False
        '
        'ILTabPage5
        '
        Me.ILTabPage5.Controls.Add(Me.Label29)
        Me.ILTabPage5.Controls.Add(Me.Label34)
        Me.ILTabPage5.Controls.Add(Me.Label30)
        Me.ILTabPage5.Controls.Add(Me.chkDisplayTitle)
        Me.ILTabPage5.Controls.Add(Me.txtColumnTitle)
        Me.ILTabPage5.Controls.Add(Me.picTitleFont)
        Me.ILTabPage5.Controls.Add(Me.cmdTitleFont)
        Me.ILTabPage5.Controls.Add(Me.picTitleBackground)
        Me.ILTabPage5.Controls.Add(Me.cmdTitleBackground)
        Me.ILTabPage5.Controls.Add(Me.cmbTitleAlignment)
        Me.ILTabPage5.Controls.Add(Me.cmdTitleSymbolsToAll)
        Me.ILTabPage5.Location = New System.Drawing.Point(4, 22)
        Me.ILTabPage5.Name = "ILTabPage5"
        Me.ILTabPage5.Size = New System.Drawing.Size(409, 181)
        Me.ILTabPage5.TabIndex = 5
        Me.ILTabPage5.Text = "Title"
        Me.ILTabPage5.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.Color.Transparent
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label29.Location = New System.Drawing.Point(46, 34)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(121, 17)
        Me.Label29.TabIndex = 56
        Me.Label29.Text = "Font:"
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.Color.Transparent
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label34.Location = New System.Drawing.Point(6, 130)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(41, 17)
        Me.Label34.TabIndex = 76
        Me.Label34.Text = "Align:"
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.Color.Transparent
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label30.Location = New System.Drawing.Point(222, 34)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(121, 17)
        Me.Label30.TabIndex = 79
        Me.Label30.Text = "Background:"
        '
        'chkDisplayTitle
        '
        Me.chkDisplayTitle.BackColor = System.Drawing.Color.Transparent
        Me.chkDisplayTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDisplayTitle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDisplayTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDisplayTitle.Location = New System.Drawing.Point(10, 10)
        Me.chkDisplayTitle.Name = "chkDisplayTitle"
        Me.chkDisplayTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDisplayTitle.Size = New System.Drawing.Size(97, 17)
        Me.chkDisplayTitle.TabIndex = 32
        Me.chkDisplayTitle.Text = "Display Title:"
        Me.chkDisplayTitle.UseVisualStyleBackColor = False
        '
        'txtColumnTitle
        '
        Me.txtColumnTitle.AcceptsReturn = True
        Me.txtColumnTitle.BackColor = System.Drawing.SystemColors.Window
        Me.txtColumnTitle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtColumnTitle.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtColumnTitle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtColumnTitle.Location = New System.Drawing.Point(109, 10)
        Me.txtColumnTitle.MaxLength = 0
        Me.txtColumnTitle.Name = "txtColumnTitle"
        Me.txtColumnTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtColumnTitle.Size = New System.Drawing.Size(233, 20)
        Me.txtColumnTitle.TabIndex = 33
        '
        'picTitleFont
        '
        Me.picTitleFont.BackColor = System.Drawing.SystemColors.Window
        Me.picTitleFont.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picTitleFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.picTitleFont.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picTitleFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picTitleFont.Location = New System.Drawing.Point(53, 50)
        Me.picTitleFont.Name = "picTitleFont"
        Me.picTitleFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picTitleFont.Size = New System.Drawing.Size(93, 73)
        Me.picTitleFont.TabIndex = 54
        Me.picTitleFont.TabStop = False
        '
        'cmdTitleFont
        '
        Me.cmdTitleFont.BackColor = System.Drawing.Color.Transparent
        Me.cmdTitleFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTitleFont.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTitleFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTitleFont.Location = New System.Drawing.Point(152, 50)
        Me.cmdTitleFont.Name = "cmdTitleFont"
        Me.cmdTitleFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTitleFont.Size = New System.Drawing.Size(63, 23)
        Me.cmdTitleFont.TabIndex = 55
        Me.cmdTitleFont.Text = "Symbol..."
        Me.cmdTitleFont.UseVisualStyleBackColor = False
        '
        'picTitleBackground
        '
        Me.picTitleBackground.BackColor = System.Drawing.SystemColors.Window
        Me.picTitleBackground.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picTitleBackground.Cursor = System.Windows.Forms.Cursors.Default
        Me.picTitleBackground.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picTitleBackground.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picTitleBackground.Location = New System.Drawing.Point(222, 50)
        Me.picTitleBackground.Name = "picTitleBackground"
        Me.picTitleBackground.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picTitleBackground.Size = New System.Drawing.Size(93, 73)
        Me.picTitleBackground.TabIndex = 57
        Me.picTitleBackground.TabStop = False
        '
        'cmdTitleBackground
        '
        Me.cmdTitleBackground.BackColor = System.Drawing.Color.Transparent
        Me.cmdTitleBackground.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTitleBackground.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTitleBackground.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTitleBackground.Location = New System.Drawing.Point(319, 50)
        Me.cmdTitleBackground.Name = "cmdTitleBackground"
        Me.cmdTitleBackground.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTitleBackground.Size = New System.Drawing.Size(63, 23)
        Me.cmdTitleBackground.TabIndex = 58
        Me.cmdTitleBackground.Text = "Symbol..."
        Me.cmdTitleBackground.UseVisualStyleBackColor = False
        '
        'cmbTitleAlignment
        '
        Me.cmbTitleAlignment.BackColor = System.Drawing.SystemColors.Window
        Me.cmbTitleAlignment.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbTitleAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTitleAlignment.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTitleAlignment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbTitleAlignment.Location = New System.Drawing.Point(51, 130)
        Me.cmbTitleAlignment.Name = "cmbTitleAlignment"
        Me.cmbTitleAlignment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbTitleAlignment.Size = New System.Drawing.Size(97, 22)
        Me.cmbTitleAlignment.TabIndex = 75
        '
        'cmdTitleSymbolsToAll
        '
        Me.cmdTitleSymbolsToAll.BackColor = System.Drawing.Color.Transparent
        Me.cmdTitleSymbolsToAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTitleSymbolsToAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTitleSymbolsToAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTitleSymbolsToAll.Location = New System.Drawing.Point(222, 145)
        Me.cmdTitleSymbolsToAll.Name = "cmdTitleSymbolsToAll"
        Me.cmdTitleSymbolsToAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTitleSymbolsToAll.Size = New System.Drawing.Size(173, 23)
        Me.cmdTitleSymbolsToAll.TabIndex = 113
        Me.cmdTitleSymbolsToAll.Text = "Apply Symbols To All Columns"
        Me.cmdTitleSymbolsToAll.UseVisualStyleBackColor = False
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.Color.Transparent
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(346, 106)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(89, 25)
        Me.cmdAdd.TabIndex = 5
        Me.cmdAdd.Text = "Add*..."
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'cmdRemove
        '
        Me.cmdRemove.BackColor = System.Drawing.Color.Transparent
        Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemove.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemove.Location = New System.Drawing.Point(346, 135)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemove.Size = New System.Drawing.Size(89, 25)
        Me.cmdRemove.TabIndex = 4
        Me.cmdRemove.Text = "Remove*..."
        Me.cmdRemove.UseVisualStyleBackColor = False
        '
        'lstListingColumns
        '
        Me.lstListingColumns.BackColor = System.Drawing.SystemColors.Window
        Me.lstListingColumns.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstListingColumns.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstListingColumns.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstListingColumns.ItemHeight = 14
        Me.lstListingColumns.Location = New System.Drawing.Point(13, 104)
        Me.lstListingColumns.Name = "lstListingColumns"
        Me.lstListingColumns.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstListingColumns.Size = New System.Drawing.Size(327, 88)
        Me.lstListingColumns.TabIndex = 3
        '
        'cmdRename
        '
        Me.cmdRename.BackColor = System.Drawing.Color.Transparent
        Me.cmdRename.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRename.Enabled = False
        Me.cmdRename.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRename.Location = New System.Drawing.Point(346, 165)
        Me.cmdRename.Name = "cmdRename"
        Me.cmdRename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRename.Size = New System.Drawing.Size(89, 25)
        Me.cmdRename.TabIndex = 2
        Me.cmdRename.Text = "Rename*..."
        Me.cmdRename.UseVisualStyleBackColor = False
        Me.cmdRename.Visible = False
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(10, 224)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(121, 17)
        Me.Label21.TabIndex = 12
        Me.Label21.Text = "Column Properties:"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(10, 195)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(305, 17)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "* Pro license required to add additional columns to index."
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(10, 10)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(433, 65)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = resources.GetString("Label19.Text")
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(10, 84)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(257, 17)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "Click on a column to modify its properties:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Frame2)
        Me.TabPage2.Controls.Add(Me.lstDisplayOrder)
        Me.TabPage2.Controls.Add(Me.cmdOrderUp)
        Me.TabPage2.Controls.Add(Me.cmdOrderDown)
        Me.TabPage2.Controls.Add(Me.cmdOrderTop)
        Me.TabPage2.Controls.Add(Me.cmdOrderBottom)
        Me.TabPage2.Controls.Add(Me.Frame1)
        Me.TabPage2.Controls.Add(Me.cmdSortBottom)
        Me.TabPage2.Controls.Add(Me.cmdSortTop)
        Me.TabPage2.Controls.Add(Me.cmdSortDown)
        Me.TabPage2.Controls.Add(Me.cmdSortUp)
        Me.TabPage2.Controls.Add(Me.lstSortOrder)
        Me.TabPage2.Controls.Add(Me.chkSortIndex)
        Me.TabPage2.Controls.Add(Me.Label18)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(455, 475)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Display/Sort Order"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.Color.Transparent
        Me.Frame2.Controls.Add(Me.OptDisplayDirectionLtoR)
        Me.Frame2.Controls.Add(Me.OptDisplayDirectionRtoL)
        Me.Frame2.Controls.Add(Me.Label38)
        Me.Frame2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(27, 152)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(417, 57)
        Me.Frame2.TabIndex = 72
        '
        'OptDisplayDirectionLtoR
        '
        Me.OptDisplayDirectionLtoR.BackColor = System.Drawing.Color.Transparent
        Me.OptDisplayDirectionLtoR.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDisplayDirectionLtoR.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptDisplayDirectionLtoR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDisplayDirectionLtoR.Location = New System.Drawing.Point(16, 8)
        Me.OptDisplayDirectionLtoR.Name = "OptDisplayDirectionLtoR"
        Me.OptDisplayDirectionLtoR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDisplayDirectionLtoR.Size = New System.Drawing.Size(289, 17)
        Me.OptDisplayDirectionLtoR.TabIndex = 74
        Me.OptDisplayDirectionLtoR.TabStop = True
        Me.OptDisplayDirectionLtoR.Text = "Columns added from left to right"
        Me.OptDisplayDirectionLtoR.UseVisualStyleBackColor = False
        '
        'OptDisplayDirectionRtoL
        '
        Me.OptDisplayDirectionRtoL.BackColor = System.Drawing.Color.Transparent
        Me.OptDisplayDirectionRtoL.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDisplayDirectionRtoL.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptDisplayDirectionRtoL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDisplayDirectionRtoL.Location = New System.Drawing.Point(16, 32)
        Me.OptDisplayDirectionRtoL.Name = "OptDisplayDirectionRtoL"
        Me.OptDisplayDirectionRtoL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDisplayDirectionRtoL.Size = New System.Drawing.Size(209, 17)
        Me.OptDisplayDirectionRtoL.TabIndex = 73
        Me.OptDisplayDirectionRtoL.TabStop = True
        Me.OptDisplayDirectionRtoL.Text = "Columns added from right to left"
        Me.OptDisplayDirectionRtoL.UseVisualStyleBackColor = False
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.Color.Transparent
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label38.Location = New System.Drawing.Point(224, 32)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(153, 17)
        Me.Label38.TabIndex = 114
        Me.Label38.Text = "(Arabic and Hebrew fonts)"
        '
        'lstDisplayOrder
        '
        Me.lstDisplayOrder.BackColor = System.Drawing.SystemColors.Window
        Me.lstDisplayOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstDisplayOrder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDisplayOrder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDisplayOrder.ItemHeight = 14
        Me.lstDisplayOrder.Location = New System.Drawing.Point(13, 58)
        Me.lstDisplayOrder.Name = "lstDisplayOrder"
        Me.lstDisplayOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstDisplayOrder.Size = New System.Drawing.Size(340, 74)
        Me.lstDisplayOrder.TabIndex = 71
        '
        'cmdOrderUp
        '
        Me.cmdOrderUp.BackColor = System.Drawing.Color.Transparent
        Me.cmdOrderUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOrderUp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOrderUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOrderUp.Location = New System.Drawing.Point(360, 52)
        Me.cmdOrderUp.Name = "cmdOrderUp"
        Me.cmdOrderUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOrderUp.Size = New System.Drawing.Size(73, 23)
        Me.cmdOrderUp.TabIndex = 70
        Me.cmdOrderUp.Text = "Up"
        Me.cmdOrderUp.UseVisualStyleBackColor = False
        '
        'cmdOrderDown
        '
        Me.cmdOrderDown.BackColor = System.Drawing.Color.Transparent
        Me.cmdOrderDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOrderDown.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOrderDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOrderDown.Location = New System.Drawing.Point(360, 75)
        Me.cmdOrderDown.Name = "cmdOrderDown"
        Me.cmdOrderDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOrderDown.Size = New System.Drawing.Size(73, 23)
        Me.cmdOrderDown.TabIndex = 69
        Me.cmdOrderDown.Text = "Down"
        Me.cmdOrderDown.UseVisualStyleBackColor = False
        '
        'cmdOrderTop
        '
        Me.cmdOrderTop.BackColor = System.Drawing.Color.Transparent
        Me.cmdOrderTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOrderTop.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOrderTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOrderTop.Location = New System.Drawing.Point(360, 98)
        Me.cmdOrderTop.Name = "cmdOrderTop"
        Me.cmdOrderTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOrderTop.Size = New System.Drawing.Size(73, 23)
        Me.cmdOrderTop.TabIndex = 68
        Me.cmdOrderTop.Text = "To Top"
        Me.cmdOrderTop.UseVisualStyleBackColor = False
        '
        'cmdOrderBottom
        '
        Me.cmdOrderBottom.BackColor = System.Drawing.Color.Transparent
        Me.cmdOrderBottom.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOrderBottom.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOrderBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOrderBottom.Location = New System.Drawing.Point(360, 121)
        Me.cmdOrderBottom.Name = "cmdOrderBottom"
        Me.cmdOrderBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOrderBottom.Size = New System.Drawing.Size(73, 23)
        Me.cmdOrderBottom.TabIndex = 67
        Me.cmdOrderBottom.Text = "To Bottom"
        Me.cmdOrderBottom.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.Color.Transparent
        Me.Frame1.Controls.Add(Me.OptSortOrderDescending)
        Me.Frame1.Controls.Add(Me.OptSortOrderAscending)
        Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(27, 410)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(313, 57)
        Me.Frame1.TabIndex = 59
        '
        'OptSortOrderDescending
        '
        Me.OptSortOrderDescending.BackColor = System.Drawing.Color.Transparent
        Me.OptSortOrderDescending.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSortOrderDescending.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptSortOrderDescending.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSortOrderDescending.Location = New System.Drawing.Point(16, 32)
        Me.OptSortOrderDescending.Name = "OptSortOrderDescending"
        Me.OptSortOrderDescending.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSortOrderDescending.Size = New System.Drawing.Size(209, 17)
        Me.OptSortOrderDescending.TabIndex = 61
        Me.OptSortOrderDescending.TabStop = True
        Me.OptSortOrderDescending.Text = "Descending"
        Me.OptSortOrderDescending.UseVisualStyleBackColor = False
        '
        'OptSortOrderAscending
        '
        Me.OptSortOrderAscending.BackColor = System.Drawing.Color.Transparent
        Me.OptSortOrderAscending.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSortOrderAscending.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptSortOrderAscending.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSortOrderAscending.Location = New System.Drawing.Point(16, 8)
        Me.OptSortOrderAscending.Name = "OptSortOrderAscending"
        Me.OptSortOrderAscending.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSortOrderAscending.Size = New System.Drawing.Size(209, 17)
        Me.OptSortOrderAscending.TabIndex = 60
        Me.OptSortOrderAscending.TabStop = True
        Me.OptSortOrderAscending.Text = "Ascending"
        Me.OptSortOrderAscending.UseVisualStyleBackColor = False
        '
        'cmdSortBottom
        '
        Me.cmdSortBottom.BackColor = System.Drawing.Color.Transparent
        Me.cmdSortBottom.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSortBottom.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSortBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSortBottom.Location = New System.Drawing.Point(360, 388)
        Me.cmdSortBottom.Name = "cmdSortBottom"
        Me.cmdSortBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSortBottom.Size = New System.Drawing.Size(73, 23)
        Me.cmdSortBottom.TabIndex = 20
        Me.cmdSortBottom.Text = "To Bottom"
        Me.cmdSortBottom.UseVisualStyleBackColor = False
        '
        'cmdSortTop
        '
        Me.cmdSortTop.BackColor = System.Drawing.Color.Transparent
        Me.cmdSortTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSortTop.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSortTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSortTop.Location = New System.Drawing.Point(360, 365)
        Me.cmdSortTop.Name = "cmdSortTop"
        Me.cmdSortTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSortTop.Size = New System.Drawing.Size(73, 23)
        Me.cmdSortTop.TabIndex = 19
        Me.cmdSortTop.Text = "To Top"
        Me.cmdSortTop.UseVisualStyleBackColor = False
        '
        'cmdSortDown
        '
        Me.cmdSortDown.BackColor = System.Drawing.Color.Transparent
        Me.cmdSortDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSortDown.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSortDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSortDown.Location = New System.Drawing.Point(360, 342)
        Me.cmdSortDown.Name = "cmdSortDown"
        Me.cmdSortDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSortDown.Size = New System.Drawing.Size(73, 23)
        Me.cmdSortDown.TabIndex = 18
        Me.cmdSortDown.Text = "Down"
        Me.cmdSortDown.UseVisualStyleBackColor = False
        '
        'cmdSortUp
        '
        Me.cmdSortUp.BackColor = System.Drawing.Color.Transparent
        Me.cmdSortUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSortUp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSortUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSortUp.Location = New System.Drawing.Point(360, 319)
        Me.cmdSortUp.Name = "cmdSortUp"
        Me.cmdSortUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSortUp.Size = New System.Drawing.Size(73, 23)
        Me.cmdSortUp.TabIndex = 17
        Me.cmdSortUp.Text = "Up"
        Me.cmdSortUp.UseVisualStyleBackColor = False
        '
        'lstSortOrder
        '
        Me.lstSortOrder.BackColor = System.Drawing.SystemColors.Window
        Me.lstSortOrder.CheckOnClick = True
        Me.lstSortOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstSortOrder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSortOrder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstSortOrder.Location = New System.Drawing.Point(24, 325)
        Me.lstSortOrder.Name = "lstSortOrder"
        Me.lstSortOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstSortOrder.Size = New System.Drawing.Size(329, 79)
        Me.lstSortOrder.TabIndex = 16
        '
        'chkSortIndex
        '
        Me.chkSortIndex.BackColor = System.Drawing.Color.Transparent
        Me.chkSortIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSortIndex.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSortIndex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSortIndex.Location = New System.Drawing.Point(13, 301)
        Me.chkSortIndex.Name = "chkSortIndex"
        Me.chkSortIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSortIndex.Size = New System.Drawing.Size(273, 21)
        Me.chkSortIndex.TabIndex = 6
        Me.chkSortIndex.Text = "Sort Index"
        Me.chkSortIndex.UseVisualStyleBackColor = False
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(10, 10)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(425, 39)
        Me.Label18.TabIndex = 66
        Me.Label18.Text = "The order in which the columns appear in the index is determined by the order in " & _
            "which the columns appear below."
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(24, 136)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(345, 17)
        Me.Label13.TabIndex = 22
        Me.Label13.Text = "To rearrange the list select an item and use the buttons to the right."
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(10, 212)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(425, 91)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = resources.GetString("Label6.Text")
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label1_0)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me.Label36)
        Me.TabPage3.Controls.Add(Me.Label35)
        Me.TabPage3.Controls.Add(Me.Label37)
        Me.TabPage3.Controls.Add(Me.Label39)
        Me.TabPage3.Controls.Add(Me.Label4)
        Me.TabPage3.Controls.Add(Me.chkMultipleColumnGroups)
        Me.TabPage3.Controls.Add(Me.txtGroupSpacing)
        Me.TabPage3.Controls.Add(Me.chkCombineListings)
        Me.TabPage3.Controls.Add(Me.Frame3)
        Me.TabPage3.Controls.Add(Me.chkClearRepeatingText)
        Me.TabPage3.Controls.Add(Me.chkAddStartingBreak)
        Me.TabPage3.Controls.Add(Me.chkCombineFirstAndLast)
        Me.TabPage3.Controls.Add(Me.chkWrapText)
        Me.TabPage3.Controls.Add(Me.chkIndexCenterOnly)
        Me.TabPage3.Controls.Add(Me.chkAllowFrameExpansion)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(455, 475)
        Me.TabPage3.TabIndex = 3
        Me.TabPage3.Text = "Options"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label1_0
        '
        Me.Label1_0.BackColor = System.Drawing.Color.Transparent
        Me.Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_0.Location = New System.Drawing.Point(37, 310)
        Me.Label1_0.Name = "Label1_0"
        Me.Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1_0.Size = New System.Drawing.Size(105, 17)
        Me.Label1_0.TabIndex = 64
        Me.Label1_0.Text = "Column Spacing:"
        Me.Label1_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(13, 86)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(417, 41)
        Me.Label15.TabIndex = 81
        Me.Label15.Text = resources.GetString("Label15.Text")
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.Transparent
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label36.Location = New System.Drawing.Point(13, 337)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(417, 33)
        Me.Label36.TabIndex = 100
        Me.Label36.Text = "If you have added a break to one of the columns in the index, this option will ad" & _
            "d a break before the first listing if the listing is not a number."
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label35.Location = New System.Drawing.Point(13, 389)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(417, 32)
        Me.Label35.TabIndex = 107
        Me.Label35.Text = "You have the option wrapping index listings around other graphic elements on the " & _
            "layout."
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.Color.Transparent
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label37.Location = New System.Drawing.Point(10, 10)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(409, 41)
        Me.Label37.TabIndex = 108
        Me.Label37.Text = "For annotation, line and polygon features listings will be created for the entire" & _
            " extent the feature.  You may limit the indexing of a line or polygon feature to" & _
            " a single point (its centriod).  "
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.Color.Transparent
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label39.Location = New System.Drawing.Point(29, 441)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(345, 17)
        Me.Label39.TabIndex = 115
        Me.Label39.Text = "(This option is ignored for Arabic and Hebrew right-to-left text)"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(13, 250)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(417, 33)
        Me.Label4.TabIndex = 116
        Me.Label4.Text = "If the page index frame is wide enough, the defined column layout will be repeate" & _
            "d as many times as possible."
        '
        'chkMultipleColumnGroups
        '
        Me.chkMultipleColumnGroups.BackColor = System.Drawing.Color.Transparent
        Me.chkMultipleColumnGroups.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMultipleColumnGroups.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMultipleColumnGroups.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMultipleColumnGroups.Location = New System.Drawing.Point(13, 280)
        Me.chkMultipleColumnGroups.Name = "chkMultipleColumnGroups"
        Me.chkMultipleColumnGroups.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMultipleColumnGroups.Size = New System.Drawing.Size(401, 25)
        Me.chkMultipleColumnGroups.TabIndex = 62
        Me.chkMultipleColumnGroups.Text = "Repeat column layout as many times as frame width will allow"
        Me.chkMultipleColumnGroups.UseVisualStyleBackColor = False
        '
        'txtGroupSpacing
        '
        Me.txtGroupSpacing.AcceptsReturn = True
        Me.txtGroupSpacing.BackColor = System.Drawing.SystemColors.Window
        Me.txtGroupSpacing.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGroupSpacing.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGroupSpacing.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGroupSpacing.Location = New System.Drawing.Point(149, 310)
        Me.txtGroupSpacing.MaxLength = 0
        Me.txtGroupSpacing.Name = "txtGroupSpacing"
        Me.txtGroupSpacing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtGroupSpacing.Size = New System.Drawing.Size(41, 20)
        Me.txtGroupSpacing.TabIndex = 63
        '
        'chkCombineListings
        '
        Me.chkCombineListings.BackColor = System.Drawing.Color.Transparent
        Me.chkCombineListings.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCombineListings.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCombineListings.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCombineListings.Location = New System.Drawing.Point(13, 125)
        Me.chkCombineListings.Name = "chkCombineListings"
        Me.chkCombineListings.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCombineListings.Size = New System.Drawing.Size(401, 23)
        Me.chkCombineListings.TabIndex = 80
        Me.chkCombineListings.Text = "Combine multiple listings of the same feature"
        Me.chkCombineListings.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.Color.Transparent
        Me.Frame3.Controls.Add(Me.txtCombineDelimeter)
        Me.Frame3.Controls.Add(Me.optCombineListingsChar)
        Me.Frame3.Controls.Add(Me.optCombineListingsNewLine)
        Me.Frame3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(29, 150)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(385, 51)
        Me.Frame3.TabIndex = 82
        '
        'txtCombineDelimeter
        '
        Me.txtCombineDelimeter.AcceptsReturn = True
        Me.txtCombineDelimeter.BackColor = System.Drawing.SystemColors.Window
        Me.txtCombineDelimeter.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCombineDelimeter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCombineDelimeter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCombineDelimeter.Location = New System.Drawing.Point(200, 24)
        Me.txtCombineDelimeter.MaxLength = 0
        Me.txtCombineDelimeter.Name = "txtCombineDelimeter"
        Me.txtCombineDelimeter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCombineDelimeter.Size = New System.Drawing.Size(49, 20)
        Me.txtCombineDelimeter.TabIndex = 85
        Me.txtCombineDelimeter.Text = ", "
        '
        'optCombineListingsChar
        '
        Me.optCombineListingsChar.BackColor = System.Drawing.Color.Transparent
        Me.optCombineListingsChar.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCombineListingsChar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombineListingsChar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCombineListingsChar.Location = New System.Drawing.Point(16, 24)
        Me.optCombineListingsChar.Name = "optCombineListingsChar"
        Me.optCombineListingsChar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCombineListingsChar.Size = New System.Drawing.Size(185, 17)
        Me.optCombineListingsChar.TabIndex = 84
        Me.optCombineListingsChar.TabStop = True
        Me.optCombineListingsChar.Text = "Separate listed items using:"
        Me.optCombineListingsChar.UseVisualStyleBackColor = False
        '
        'optCombineListingsNewLine
        '
        Me.optCombineListingsNewLine.BackColor = System.Drawing.Color.Transparent
        Me.optCombineListingsNewLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCombineListingsNewLine.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombineListingsNewLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCombineListingsNewLine.Location = New System.Drawing.Point(16, 4)
        Me.optCombineListingsNewLine.Name = "optCombineListingsNewLine"
        Me.optCombineListingsNewLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCombineListingsNewLine.Size = New System.Drawing.Size(265, 17)
        Me.optCombineListingsNewLine.TabIndex = 83
        Me.optCombineListingsNewLine.TabStop = True
        Me.optCombineListingsNewLine.Text = "Separate each listed item by a  new line"
        Me.optCombineListingsNewLine.UseVisualStyleBackColor = False
        '
        'chkClearRepeatingText
        '
        Me.chkClearRepeatingText.BackColor = System.Drawing.Color.Transparent
        Me.chkClearRepeatingText.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkClearRepeatingText.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkClearRepeatingText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkClearRepeatingText.Location = New System.Drawing.Point(13, 224)
        Me.chkClearRepeatingText.Name = "chkClearRepeatingText"
        Me.chkClearRepeatingText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkClearRepeatingText.Size = New System.Drawing.Size(401, 19)
        Me.chkClearRepeatingText.TabIndex = 98
        Me.chkClearRepeatingText.Text = "Drop text from subsequent rows when listings are the same"
        Me.chkClearRepeatingText.UseVisualStyleBackColor = False
        '
        'chkAddStartingBreak
        '
        Me.chkAddStartingBreak.BackColor = System.Drawing.Color.Transparent
        Me.chkAddStartingBreak.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAddStartingBreak.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAddStartingBreak.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAddStartingBreak.Location = New System.Drawing.Point(13, 369)
        Me.chkAddStartingBreak.Name = "chkAddStartingBreak"
        Me.chkAddStartingBreak.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAddStartingBreak.Size = New System.Drawing.Size(401, 17)
        Me.chkAddStartingBreak.TabIndex = 99
        Me.chkAddStartingBreak.Text = "Add a starting break when first listing is not numeric"
        Me.chkAddStartingBreak.UseVisualStyleBackColor = False
        '
        'chkCombineFirstAndLast
        '
        Me.chkCombineFirstAndLast.BackColor = System.Drawing.Color.Transparent
        Me.chkCombineFirstAndLast.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCombineFirstAndLast.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCombineFirstAndLast.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCombineFirstAndLast.Location = New System.Drawing.Point(45, 202)
        Me.chkCombineFirstAndLast.Name = "chkCombineFirstAndLast"
        Me.chkCombineFirstAndLast.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCombineFirstAndLast.Size = New System.Drawing.Size(393, 21)
        Me.chkCombineFirstAndLast.TabIndex = 105
        Me.chkCombineFirstAndLast.Text = "If there are more than two listings, only show first and last listing"
        Me.chkCombineFirstAndLast.UseVisualStyleBackColor = False
        '
        'chkWrapText
        '
        Me.chkWrapText.BackColor = System.Drawing.Color.Transparent
        Me.chkWrapText.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkWrapText.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWrapText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkWrapText.Location = New System.Drawing.Point(13, 422)
        Me.chkWrapText.Name = "chkWrapText"
        Me.chkWrapText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkWrapText.Size = New System.Drawing.Size(401, 17)
        Me.chkWrapText.TabIndex = 106
        Me.chkWrapText.Text = "Wrap page index around other layout graphics"
        Me.chkWrapText.UseVisualStyleBackColor = False
        '
        'chkIndexCenterOnly
        '
        Me.chkIndexCenterOnly.BackColor = System.Drawing.Color.Transparent
        Me.chkIndexCenterOnly.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIndexCenterOnly.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIndexCenterOnly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIndexCenterOnly.Location = New System.Drawing.Point(13, 54)
        Me.chkIndexCenterOnly.Name = "chkIndexCenterOnly"
        Me.chkIndexCenterOnly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIndexCenterOnly.Size = New System.Drawing.Size(417, 25)
        Me.chkIndexCenterOnly.TabIndex = 109
        Me.chkIndexCenterOnly.Text = "Only index the center point of annotation, line and polygon features"
        Me.chkIndexCenterOnly.UseVisualStyleBackColor = False
        '
        'chkAllowFrameExpansion
        '
        Me.chkAllowFrameExpansion.BackColor = System.Drawing.Color.Transparent
        Me.chkAllowFrameExpansion.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAllowFrameExpansion.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllowFrameExpansion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllowFrameExpansion.Location = New System.Drawing.Point(196, 311)
        Me.chkAllowFrameExpansion.Name = "chkAllowFrameExpansion"
        Me.chkAllowFrameExpansion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAllowFrameExpansion.Size = New System.Drawing.Size(225, 17)
        Me.chkAllowFrameExpansion.TabIndex = 117
        Me.chkAllowFrameExpansion.Text = "Allow frame to expand as needed"
        Me.chkAllowFrameExpansion.UseVisualStyleBackColor = False
        '
        'PageIndexPropertyPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.SSTabPageIndexProperties)
        Me.Controls.Add(Me.Image2)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "PageIndexPropertyPage"
        Me.Size = New System.Drawing.Size(477, 539)
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTabPageIndexProperties.ResumeLayout(False)
        Me.TabPage0.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SSTabColumnProps.ResumeLayout(False)
        Me.ILTabPage0.ResumeLayout(False)
        Me.ILTabPage0.PerformLayout()
        Me.ILTabPage1.ResumeLayout(False)
        CType(Me.picColumnFont, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ILTabPage2.ResumeLayout(False)
        CType(Me.picBackgroundSymbol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAlternateBackgroundSymbol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ILTabPage3.ResumeLayout(False)
        Me.ILTabPage3.PerformLayout()
        Me.ILTabPage4.ResumeLayout(False)
        Me.ILTabPage4.PerformLayout()
        CType(Me.picBreakFont, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ILTabPage5.ResumeLayout(False)
        Me.ILTabPage5.PerformLayout()
        CType(Me.picTitleFont, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTitleBackground, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
