<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GeoTextPropertyPage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GeoTextPropertyPage))
        Me.Image2 = New System.Windows.Forms.PictureBox
        Me.lblTitle2 = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.txtWrapLength = New System.Windows.Forms.TextBox
        Me.chkWrapText = New System.Windows.Forms.CheckBox
        Me.OptQueryFixedPoint = New System.Windows.Forms.RadioButton
        Me.OptQueryMapFrame = New System.Windows.Forms.RadioButton
        Me.OptQueryLabelPoint = New System.Windows.Forms.RadioButton
        Me.cmdExpression = New System.Windows.Forms.Button
        Me.txtExpression = New System.Windows.Forms.TextBox
        Me.chkOffset = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.SSTabGeoTextProperties = New System.Windows.Forms.TabControl
        Me.TabPage0 = New System.Windows.Forms.TabPage
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label44 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.cmbFeatureLayer = New System.Windows.Forms.ComboBox
        Me.cmbDataFrame = New System.Windows.Forms.ComboBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.lblBufferDistance = New System.Windows.Forms.Label
        Me.lblOffsetPointX = New System.Windows.Forms.Label
        Me.lblQueryPointX = New System.Windows.Forms.Label
        Me.txtBufferDistance = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.chkBuffer = New System.Windows.Forms.CheckBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtQueryX = New System.Windows.Forms.TextBox
        Me.txtQueryY = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtOffsetX = New System.Windows.Forms.TextBox
        Me.txtOffsetY = New System.Windows.Forms.TextBox
        Me.Label94 = New System.Windows.Forms.Label
        Me.Label95 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbQueryFramePosition = New System.Windows.Forms.ComboBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.optExtractOne = New System.Windows.Forms.RadioButton
        Me.Label43 = New System.Windows.Forms.Label
        Me.optExtractAll = New System.Windows.Forms.RadioButton
        Me.chkVisibleOnly = New System.Windows.Forms.CheckBox
        Me.txtNoFeatureFound = New System.Windows.Forms.TextBox
        Me.chkNoFeatureFound = New System.Windows.Forms.CheckBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.Frame3 = New System.Windows.Forms.Panel
        Me.txtDelimeter = New System.Windows.Forms.TextBox
        Me.optCombineChar = New System.Windows.Forms.RadioButton
        Me.optCombineNewLine = New System.Windows.Forms.RadioButton
        Me.Label14 = New System.Windows.Forms.Label
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTabGeoTextProperties.SuspendLayout()
        Me.TabPage0.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Image2
        '
        Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
        Me.Image2.Location = New System.Drawing.Point(10, 10)
        Me.Image2.Name = "Image2"
        Me.Image2.Size = New System.Drawing.Size(16, 16)
        Me.Image2.TabIndex = 15
        Me.Image2.TabStop = False
        '
        'lblTitle2
        '
        Me.lblTitle2.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitle2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitle2.Location = New System.Drawing.Point(155, 10)
        Me.lblTitle2.Name = "lblTitle2"
        Me.lblTitle2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTitle2.Size = New System.Drawing.Size(282, 25)
        Me.lblTitle2.TabIndex = 14
        Me.lblTitle2.Text = "(some properties override Text Element properties.)"
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitle.Location = New System.Drawing.Point(29, 10)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTitle.Size = New System.Drawing.Size(144, 17)
        Me.lblTitle.TabIndex = 13
        Me.lblTitle.Text = "Geo-Text Properties"
        '
        'txtWrapLength
        '
        Me.txtWrapLength.AcceptsReturn = True
        Me.txtWrapLength.BackColor = System.Drawing.SystemColors.Window
        Me.txtWrapLength.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWrapLength.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWrapLength.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWrapLength.Location = New System.Drawing.Point(186, 365)
        Me.txtWrapLength.MaxLength = 0
        Me.txtWrapLength.Name = "txtWrapLength"
        Me.txtWrapLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWrapLength.Size = New System.Drawing.Size(41, 20)
        Me.txtWrapLength.TabIndex = 20
        Me.txtWrapLength.Text = "0"
        Me.txtWrapLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkWrapText
        '
        Me.chkWrapText.BackColor = System.Drawing.Color.Transparent
        Me.chkWrapText.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkWrapText.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWrapText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkWrapText.Location = New System.Drawing.Point(26, 365)
        Me.chkWrapText.Name = "chkWrapText"
        Me.chkWrapText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkWrapText.Size = New System.Drawing.Size(163, 21)
        Me.chkWrapText.TabIndex = 19
        Me.chkWrapText.Text = "Wrap text if longer than"
        Me.chkWrapText.UseVisualStyleBackColor = False
        '
        'OptQueryFixedPoint
        '
        Me.OptQueryFixedPoint.BackColor = System.Drawing.Color.Transparent
        Me.OptQueryFixedPoint.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptQueryFixedPoint.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptQueryFixedPoint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptQueryFixedPoint.Location = New System.Drawing.Point(13, 104)
        Me.OptQueryFixedPoint.Name = "OptQueryFixedPoint"
        Me.OptQueryFixedPoint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptQueryFixedPoint.Size = New System.Drawing.Size(419, 17)
        Me.OptQueryFixedPoint.TabIndex = 17
        Me.OptQueryFixedPoint.TabStop = True
        Me.OptQueryFixedPoint.Text = "Use a fixed position on the layout as the query point:"
        Me.OptQueryFixedPoint.UseVisualStyleBackColor = False
        '
        'OptQueryMapFrame
        '
        Me.OptQueryMapFrame.BackColor = System.Drawing.Color.Transparent
        Me.OptQueryMapFrame.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptQueryMapFrame.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptQueryMapFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptQueryMapFrame.Location = New System.Drawing.Point(13, 200)
        Me.OptQueryMapFrame.Name = "OptQueryMapFrame"
        Me.OptQueryMapFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptQueryMapFrame.Size = New System.Drawing.Size(419, 17)
        Me.OptQueryMapFrame.TabIndex = 12
        Me.OptQueryMapFrame.TabStop = True
        Me.OptQueryMapFrame.Text = "Use a relative position on the map frame as the query point:"
        Me.OptQueryMapFrame.UseVisualStyleBackColor = False
        '
        'OptQueryLabelPoint
        '
        Me.OptQueryLabelPoint.BackColor = System.Drawing.Color.Transparent
        Me.OptQueryLabelPoint.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptQueryLabelPoint.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptQueryLabelPoint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptQueryLabelPoint.Location = New System.Drawing.Point(13, 61)
        Me.OptQueryLabelPoint.Name = "OptQueryLabelPoint"
        Me.OptQueryLabelPoint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptQueryLabelPoint.Size = New System.Drawing.Size(430, 17)
        Me.OptQueryLabelPoint.TabIndex = 11
        Me.OptQueryLabelPoint.TabStop = True
        Me.OptQueryLabelPoint.Text = "Use the current position of the Geo-Text Element as the query point"
        Me.OptQueryLabelPoint.UseVisualStyleBackColor = False
        '
        'cmdExpression
        '
        Me.cmdExpression.BackColor = System.Drawing.Color.Transparent
        Me.cmdExpression.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExpression.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExpression.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExpression.Location = New System.Drawing.Point(350, 294)
        Me.cmdExpression.Name = "cmdExpression"
        Me.cmdExpression.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExpression.Size = New System.Drawing.Size(85, 23)
        Me.cmdExpression.TabIndex = 8
        Me.cmdExpression.Text = "Expression..."
        Me.cmdExpression.UseVisualStyleBackColor = False
        '
        'txtExpression
        '
        Me.txtExpression.AcceptsReturn = True
        Me.txtExpression.BackColor = System.Drawing.SystemColors.Window
        Me.txtExpression.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtExpression.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExpression.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtExpression.Location = New System.Drawing.Point(26, 293)
        Me.txtExpression.MaxLength = 0
        Me.txtExpression.Multiline = True
        Me.txtExpression.Name = "txtExpression"
        Me.txtExpression.ReadOnly = True
        Me.txtExpression.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtExpression.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtExpression.Size = New System.Drawing.Size(318, 64)
        Me.txtExpression.TabIndex = 7
        Me.txtExpression.Text = "Text1"
        '
        'chkOffset
        '
        Me.chkOffset.BackColor = System.Drawing.Color.Transparent
        Me.chkOffset.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkOffset.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOffset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkOffset.Location = New System.Drawing.Point(13, 299)
        Me.chkOffset.Name = "chkOffset"
        Me.chkOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkOffset.Size = New System.Drawing.Size(395, 21)
        Me.chkOffset.TabIndex = 5
        Me.chkOffset.Text = "Offset the query point by:"
        Me.chkOffset.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(232, 369)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(105, 17)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "characters"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(10, 74)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(105, 17)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Text Source"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(10, 236)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(105, 17)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Text Expression:"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(23, 253)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(409, 38)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "The text in the Geo-Text Element is determined by an expression that extracts inf" & _
            "ormation from the selected layer's attribute table."
        '
        'SSTabGeoTextProperties
        '
        Me.SSTabGeoTextProperties.Controls.Add(Me.TabPage0)
        Me.SSTabGeoTextProperties.Controls.Add(Me.TabPage1)
        Me.SSTabGeoTextProperties.Controls.Add(Me.TabPage3)
        Me.SSTabGeoTextProperties.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTabGeoTextProperties.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTabGeoTextProperties.Location = New System.Drawing.Point(10, 35)
        Me.SSTabGeoTextProperties.Name = "SSTabGeoTextProperties"
        Me.SSTabGeoTextProperties.SelectedIndex = 0
        Me.SSTabGeoTextProperties.Size = New System.Drawing.Size(463, 501)
        Me.SSTabGeoTextProperties.TabIndex = 17
        '
        'TabPage0
        '
        Me.TabPage0.Controls.Add(Me.Label12)
        Me.TabPage0.Controls.Add(Me.txtWrapLength)
        Me.TabPage0.Controls.Add(Me.Label44)
        Me.TabPage0.Controls.Add(Me.chkWrapText)
        Me.TabPage0.Controls.Add(Me.Label20)
        Me.TabPage0.Controls.Add(Me.Label11)
        Me.TabPage0.Controls.Add(Me.Label6)
        Me.TabPage0.Controls.Add(Me.cmbFeatureLayer)
        Me.TabPage0.Controls.Add(Me.cmbDataFrame)
        Me.TabPage0.Controls.Add(Me.cmdExpression)
        Me.TabPage0.Controls.Add(Me.Label4)
        Me.TabPage0.Controls.Add(Me.txtExpression)
        Me.TabPage0.Controls.Add(Me.Label2)
        Me.TabPage0.Controls.Add(Me.Label7)
        Me.TabPage0.Location = New System.Drawing.Point(4, 22)
        Me.TabPage0.Name = "TabPage0"
        Me.TabPage0.Size = New System.Drawing.Size(455, 475)
        Me.TabPage0.TabIndex = 0
        Me.TabPage0.Text = "Text Source"
        Me.TabPage0.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(10, 91)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(409, 34)
        Me.Label12.TabIndex = 106
        Me.Label12.Text = "The source of the text label is a layer in the selected map window."
        '
        'Label44
        '
        Me.Label44.BackColor = System.Drawing.Color.Transparent
        Me.Label44.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label44.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label44.Location = New System.Drawing.Point(10, 176)
        Me.Label44.Name = "Label44"
        Me.Label44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label44.Size = New System.Drawing.Size(161, 17)
        Me.Label44.TabIndex = 105
        Me.Label44.Text = "Layer:"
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
        Me.Label20.Size = New System.Drawing.Size(433, 64)
        Me.Label20.TabIndex = 10
        Me.Label20.Text = resources.GetString("Label20.Text")
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(10, 125)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(161, 17)
        Me.Label11.TabIndex = 97
        Me.Label11.Text = "Map:"
        '
        'cmbFeatureLayer
        '
        Me.cmbFeatureLayer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFeatureLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFeatureLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFeatureLayer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFeatureLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFeatureLayer.Location = New System.Drawing.Point(10, 195)
        Me.cmbFeatureLayer.Name = "cmbFeatureLayer"
        Me.cmbFeatureLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFeatureLayer.Size = New System.Drawing.Size(425, 22)
        Me.cmbFeatureLayer.TabIndex = 91
        '
        'cmbDataFrame
        '
        Me.cmbDataFrame.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDataFrame.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDataFrame.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataFrame.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDataFrame.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDataFrame.Location = New System.Drawing.Point(10, 145)
        Me.cmbDataFrame.Name = "cmbDataFrame"
        Me.cmbDataFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDataFrame.Size = New System.Drawing.Size(425, 22)
        Me.cmbDataFrame.TabIndex = 92
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.OptQueryLabelPoint)
        Me.TabPage1.Controls.Add(Me.lblBufferDistance)
        Me.TabPage1.Controls.Add(Me.lblOffsetPointX)
        Me.TabPage1.Controls.Add(Me.lblQueryPointX)
        Me.TabPage1.Controls.Add(Me.txtBufferDistance)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.chkBuffer)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.txtQueryX)
        Me.TabPage1.Controls.Add(Me.txtQueryY)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.txtOffsetX)
        Me.TabPage1.Controls.Add(Me.txtOffsetY)
        Me.TabPage1.Controls.Add(Me.Label94)
        Me.TabPage1.Controls.Add(Me.Label95)
        Me.TabPage1.Controls.Add(Me.chkOffset)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.cmbQueryFramePosition)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.OptQueryFixedPoint)
        Me.TabPage1.Controls.Add(Me.OptQueryMapFrame)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(455, 475)
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "Query Point"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblBufferDistance
        '
        Me.lblBufferDistance.BackColor = System.Drawing.Color.Transparent
        Me.lblBufferDistance.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBufferDistance.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBufferDistance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBufferDistance.Location = New System.Drawing.Point(243, 445)
        Me.lblBufferDistance.Name = "lblBufferDistance"
        Me.lblBufferDistance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBufferDistance.Size = New System.Drawing.Size(121, 17)
        Me.lblBufferDistance.TabIndex = 125
        '
        'lblOffsetPointX
        '
        Me.lblOffsetPointX.BackColor = System.Drawing.Color.Transparent
        Me.lblOffsetPointX.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOffsetPointX.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOffsetPointX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOffsetPointX.Location = New System.Drawing.Point(149, 329)
        Me.lblOffsetPointX.Name = "lblOffsetPointX"
        Me.lblOffsetPointX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOffsetPointX.Size = New System.Drawing.Size(121, 17)
        Me.lblOffsetPointX.TabIndex = 124
        Me.lblOffsetPointX.Text = "lblOffsetPointX"
        '
        'lblQueryPointX
        '
        Me.lblQueryPointX.BackColor = System.Drawing.Color.Transparent
        Me.lblQueryPointX.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblQueryPointX.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQueryPointX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblQueryPointX.Location = New System.Drawing.Point(150, 148)
        Me.lblQueryPointX.Name = "lblQueryPointX"
        Me.lblQueryPointX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblQueryPointX.Size = New System.Drawing.Size(121, 17)
        Me.lblQueryPointX.TabIndex = 123
        Me.lblQueryPointX.Text = "lblQueryPointX"
        '
        'txtBufferDistance
        '
        Me.txtBufferDistance.AcceptsReturn = True
        Me.txtBufferDistance.BackColor = System.Drawing.SystemColors.Window
        Me.txtBufferDistance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBufferDistance.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBufferDistance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBufferDistance.Location = New System.Drawing.Point(142, 442)
        Me.txtBufferDistance.MaxLength = 0
        Me.txtBufferDistance.Name = "txtBufferDistance"
        Me.txtBufferDistance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBufferDistance.Size = New System.Drawing.Size(95, 20)
        Me.txtBufferDistance.TabIndex = 120
        Me.txtBufferDistance.Text = "0"
        Me.txtBufferDistance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(31, 442)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(108, 17)
        Me.Label10.TabIndex = 122
        Me.Label10.Text = "Buffer Distance:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkBuffer
        '
        Me.chkBuffer.BackColor = System.Drawing.Color.Transparent
        Me.chkBuffer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkBuffer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBuffer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBuffer.Location = New System.Drawing.Point(13, 415)
        Me.chkBuffer.Name = "chkBuffer"
        Me.chkBuffer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkBuffer.Size = New System.Drawing.Size(395, 21)
        Me.chkBuffer.TabIndex = 118
        Me.chkBuffer.Text = "Buffer the query point by:"
        Me.chkBuffer.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(10, 382)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(433, 45)
        Me.Label13.TabIndex = 119
        Me.Label13.Text = "This option allows you to expand the query point to an area centered on the query" & _
            " point with a defined radius (in Map Units)."
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(33, 124)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(410, 17)
        Me.Label9.TabIndex = 117
        Me.Label9.Text = "If you move the Geo-Text Element, the query point does not move."
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(33, 81)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(410, 17)
        Me.Label8.TabIndex = 116
        Me.Label8.Text = "If you move the Geo-Text Element, the query point moves as well."
        '
        'txtQueryX
        '
        Me.txtQueryX.AcceptsReturn = True
        Me.txtQueryX.BackColor = System.Drawing.SystemColors.Window
        Me.txtQueryX.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtQueryX.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQueryX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtQueryX.Location = New System.Drawing.Point(48, 148)
        Me.txtQueryX.MaxLength = 0
        Me.txtQueryX.Name = "txtQueryX"
        Me.txtQueryX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtQueryX.Size = New System.Drawing.Size(95, 20)
        Me.txtQueryX.TabIndex = 112
        Me.txtQueryX.Text = "0"
        Me.txtQueryX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtQueryY
        '
        Me.txtQueryY.AcceptsReturn = True
        Me.txtQueryY.BackColor = System.Drawing.SystemColors.Window
        Me.txtQueryY.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtQueryY.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQueryY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtQueryY.Location = New System.Drawing.Point(48, 171)
        Me.txtQueryY.MaxLength = 0
        Me.txtQueryY.Name = "txtQueryY"
        Me.txtQueryY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtQueryY.Size = New System.Drawing.Size(95, 20)
        Me.txtQueryY.TabIndex = 113
        Me.txtQueryY.Text = "0"
        Me.txtQueryY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(31, 148)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(18, 17)
        Me.Label3.TabIndex = 114
        Me.Label3.Text = "X:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(31, 171)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(18, 17)
        Me.Label5.TabIndex = 115
        Me.Label5.Text = "Y:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtOffsetX
        '
        Me.txtOffsetX.AcceptsReturn = True
        Me.txtOffsetX.BackColor = System.Drawing.SystemColors.Window
        Me.txtOffsetX.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOffsetX.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOffsetX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOffsetX.Location = New System.Drawing.Point(48, 326)
        Me.txtOffsetX.MaxLength = 0
        Me.txtOffsetX.Name = "txtOffsetX"
        Me.txtOffsetX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtOffsetX.Size = New System.Drawing.Size(95, 20)
        Me.txtOffsetX.TabIndex = 108
        Me.txtOffsetX.Text = "0"
        Me.txtOffsetX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtOffsetY
        '
        Me.txtOffsetY.AcceptsReturn = True
        Me.txtOffsetY.BackColor = System.Drawing.SystemColors.Window
        Me.txtOffsetY.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOffsetY.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOffsetY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOffsetY.Location = New System.Drawing.Point(48, 349)
        Me.txtOffsetY.MaxLength = 0
        Me.txtOffsetY.Name = "txtOffsetY"
        Me.txtOffsetY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtOffsetY.Size = New System.Drawing.Size(95, 20)
        Me.txtOffsetY.TabIndex = 109
        Me.txtOffsetY.Text = "0"
        Me.txtOffsetY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label94
        '
        Me.Label94.BackColor = System.Drawing.Color.Transparent
        Me.Label94.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label94.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label94.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label94.Location = New System.Drawing.Point(31, 326)
        Me.Label94.Name = "Label94"
        Me.Label94.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label94.Size = New System.Drawing.Size(18, 17)
        Me.Label94.TabIndex = 110
        Me.Label94.Text = "X:"
        Me.Label94.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label95
        '
        Me.Label95.BackColor = System.Drawing.Color.Transparent
        Me.Label95.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label95.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label95.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label95.Location = New System.Drawing.Point(31, 349)
        Me.Label95.Name = "Label95"
        Me.Label95.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label95.Size = New System.Drawing.Size(18, 17)
        Me.Label95.TabIndex = 111
        Me.Label95.Text = "Y:"
        Me.Label95.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(10, 264)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(433, 45)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "This option allows you to offset the query point.  It is useful when you are usin" & _
            "g one of the above relative positions (for example, the upper-left corner of the " & _
            "map frame)."
        '
        'cmbQueryFramePosition
        '
        Me.cmbQueryFramePosition.BackColor = System.Drawing.SystemColors.Window
        Me.cmbQueryFramePosition.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbQueryFramePosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbQueryFramePosition.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbQueryFramePosition.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbQueryFramePosition.Items.AddRange(New Object() {"Upper Left", "Upper Center", "Upper Right", "Center Left", "Center", "Center Right", "Lower Left", "Lower Center", "Lower Right"})
        Me.cmbQueryFramePosition.Location = New System.Drawing.Point(33, 228)
        Me.cmbQueryFramePosition.Name = "cmbQueryFramePosition"
        Me.cmbQueryFramePosition.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbQueryFramePosition.Size = New System.Drawing.Size(359, 22)
        Me.cmbQueryFramePosition.TabIndex = 30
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
        Me.Label19.Size = New System.Drawing.Size(433, 55)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "The Geo-Text element starts with a point on the layout and then queries the under" & _
            "lying map for information about features at that point. There are a number of di" & _
            "fferent ways to select the query point."
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Panel1)
        Me.TabPage3.Controls.Add(Me.chkVisibleOnly)
        Me.TabPage3.Controls.Add(Me.txtNoFeatureFound)
        Me.TabPage3.Controls.Add(Me.chkNoFeatureFound)
        Me.TabPage3.Controls.Add(Me.Label41)
        Me.TabPage3.Controls.Add(Me.Frame3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(455, 475)
        Me.TabPage3.TabIndex = 3
        Me.TabPage3.Text = "Options"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.optExtractOne)
        Me.Panel1.Controls.Add(Me.Label43)
        Me.Panel1.Controls.Add(Me.optExtractAll)
        Me.Panel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Panel1.Location = New System.Drawing.Point(3, 210)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel1.Size = New System.Drawing.Size(449, 109)
        Me.Panel1.TabIndex = 86
        '
        'optExtractOne
        '
        Me.optExtractOne.BackColor = System.Drawing.Color.Transparent
        Me.optExtractOne.Cursor = System.Windows.Forms.Cursors.Default
        Me.optExtractOne.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExtractOne.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optExtractOne.Location = New System.Drawing.Point(10, 3)
        Me.optExtractOne.Name = "optExtractOne"
        Me.optExtractOne.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optExtractOne.Size = New System.Drawing.Size(409, 17)
        Me.optExtractOne.TabIndex = 89
        Me.optExtractOne.Text = "Extract information from a single feature at the query point"
        Me.optExtractOne.UseVisualStyleBackColor = False
        '
        'Label43
        '
        Me.Label43.BackColor = System.Drawing.Color.Transparent
        Me.Label43.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label43.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label43.Location = New System.Drawing.Point(26, 26)
        Me.Label43.Name = "Label43"
        Me.Label43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label43.Size = New System.Drawing.Size(403, 25)
        Me.Label43.TabIndex = 116
        Me.Label43.Text = "If multiple features are located at query point, one is selected randomly."
        '
        'optExtractAll
        '
        Me.optExtractAll.BackColor = System.Drawing.Color.Transparent
        Me.optExtractAll.Checked = True
        Me.optExtractAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.optExtractAll.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExtractAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optExtractAll.Location = New System.Drawing.Point(10, 54)
        Me.optExtractAll.Name = "optExtractAll"
        Me.optExtractAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optExtractAll.Size = New System.Drawing.Size(377, 21)
        Me.optExtractAll.TabIndex = 86
        Me.optExtractAll.TabStop = True
        Me.optExtractAll.Text = "Extract information from all features at the query point"
        Me.optExtractAll.UseVisualStyleBackColor = False
        '
        'chkVisibleOnly
        '
        Me.chkVisibleOnly.BackColor = System.Drawing.Color.Transparent
        Me.chkVisibleOnly.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkVisibleOnly.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkVisibleOnly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkVisibleOnly.Location = New System.Drawing.Point(13, 17)
        Me.chkVisibleOnly.Name = "chkVisibleOnly"
        Me.chkVisibleOnly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkVisibleOnly.Size = New System.Drawing.Size(395, 21)
        Me.chkVisibleOnly.TabIndex = 119
        Me.chkVisibleOnly.Text = "Only generate Geo-Text when layer is visible (turned on)"
        Me.chkVisibleOnly.UseVisualStyleBackColor = False
        '
        'txtNoFeatureFound
        '
        Me.txtNoFeatureFound.AcceptsReturn = True
        Me.txtNoFeatureFound.BackColor = System.Drawing.SystemColors.Window
        Me.txtNoFeatureFound.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNoFeatureFound.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNoFeatureFound.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNoFeatureFound.Location = New System.Drawing.Point(32, 85)
        Me.txtNoFeatureFound.MaxLength = 0
        Me.txtNoFeatureFound.Multiline = True
        Me.txtNoFeatureFound.Name = "txtNoFeatureFound"
        Me.txtNoFeatureFound.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNoFeatureFound.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNoFeatureFound.Size = New System.Drawing.Size(318, 64)
        Me.txtNoFeatureFound.TabIndex = 118
        '
        'chkNoFeatureFound
        '
        Me.chkNoFeatureFound.BackColor = System.Drawing.Color.Transparent
        Me.chkNoFeatureFound.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkNoFeatureFound.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNoFeatureFound.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNoFeatureFound.Location = New System.Drawing.Point(13, 54)
        Me.chkNoFeatureFound.Name = "chkNoFeatureFound"
        Me.chkNoFeatureFound.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkNoFeatureFound.Size = New System.Drawing.Size(395, 21)
        Me.chkNoFeatureFound.TabIndex = 117
        Me.chkNoFeatureFound.Text = "If no feature is found at the query point, set text label to:"
        Me.chkNoFeatureFound.UseVisualStyleBackColor = False
        '
        'Label41
        '
        Me.Label41.BackColor = System.Drawing.Color.Transparent
        Me.Label41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label41.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label41.Location = New System.Drawing.Point(10, 176)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(409, 41)
        Me.Label41.TabIndex = 108
        Me.Label41.Text = "If multiple features are located at the query point, you can select whether infor" & _
            "mation is extracted from one or all features."
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.Color.Transparent
        Me.Frame3.Controls.Add(Me.txtDelimeter)
        Me.Frame3.Controls.Add(Me.optCombineChar)
        Me.Frame3.Controls.Add(Me.optCombineNewLine)
        Me.Frame3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(17, 321)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(385, 51)
        Me.Frame3.TabIndex = 82
        '
        'txtDelimeter
        '
        Me.txtDelimeter.AcceptsReturn = True
        Me.txtDelimeter.BackColor = System.Drawing.SystemColors.Window
        Me.txtDelimeter.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDelimeter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDelimeter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDelimeter.Location = New System.Drawing.Point(281, 24)
        Me.txtDelimeter.MaxLength = 0
        Me.txtDelimeter.Name = "txtDelimeter"
        Me.txtDelimeter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDelimeter.Size = New System.Drawing.Size(49, 20)
        Me.txtDelimeter.TabIndex = 85
        Me.txtDelimeter.Text = ", "
        '
        'optCombineChar
        '
        Me.optCombineChar.BackColor = System.Drawing.Color.Transparent
        Me.optCombineChar.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCombineChar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombineChar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCombineChar.Location = New System.Drawing.Point(16, 24)
        Me.optCombineChar.Name = "optCombineChar"
        Me.optCombineChar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCombineChar.Size = New System.Drawing.Size(270, 17)
        Me.optCombineChar.TabIndex = 84
        Me.optCombineChar.TabStop = True
        Me.optCombineChar.Text = "Separate each feature's information using:"
        Me.optCombineChar.UseVisualStyleBackColor = False
        '
        'optCombineNewLine
        '
        Me.optCombineNewLine.BackColor = System.Drawing.Color.Transparent
        Me.optCombineNewLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCombineNewLine.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombineNewLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCombineNewLine.Location = New System.Drawing.Point(16, 4)
        Me.optCombineNewLine.Name = "optCombineNewLine"
        Me.optCombineNewLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCombineNewLine.Size = New System.Drawing.Size(345, 17)
        Me.optCombineNewLine.TabIndex = 83
        Me.optCombineNewLine.TabStop = True
        Me.optCombineNewLine.Text = "Separate each feature's information by a  new line"
        Me.optCombineNewLine.UseVisualStyleBackColor = False
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(26, 78)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(403, 25)
        Me.Label14.TabIndex = 121
        Me.Label14.Text = "Results are automatically sorted and duplicates are removed."
        '
        'GeoTextPropertyPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.SSTabGeoTextProperties)
        Me.Controls.Add(Me.Image2)
        Me.Controls.Add(Me.lblTitle2)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "GeoTextPropertyPage"
        Me.Size = New System.Drawing.Size(483, 549)
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTabGeoTextProperties.ResumeLayout(False)
        Me.TabPage0.ResumeLayout(False)
        Me.TabPage0.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Image2 As System.Windows.Forms.PictureBox
    Public WithEvents lblTitle2 As System.Windows.Forms.Label
    Public WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents txtWrapLength As System.Windows.Forms.TextBox
    Public WithEvents chkWrapText As System.Windows.Forms.CheckBox
    Public WithEvents OptQueryFixedPoint As System.Windows.Forms.RadioButton
    Public WithEvents OptQueryMapFrame As System.Windows.Forms.RadioButton
    Public WithEvents OptQueryLabelPoint As System.Windows.Forms.RadioButton
    Public WithEvents cmdExpression As System.Windows.Forms.Button
    Public WithEvents txtExpression As System.Windows.Forms.TextBox
    Public WithEvents chkOffset As System.Windows.Forms.CheckBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents SSTabGeoTextProperties As System.Windows.Forms.TabControl
    Public WithEvents TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents optExtractAll As System.Windows.Forms.RadioButton
    Public WithEvents optExtractOne As System.Windows.Forms.RadioButton
    Public WithEvents cmbFeatureLayer As System.Windows.Forms.ComboBox
    Public WithEvents cmbDataFrame As System.Windows.Forms.ComboBox
    Public WithEvents TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents Label41 As System.Windows.Forms.Label
    Public WithEvents Label43 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.Panel
    Public WithEvents txtDelimeter As System.Windows.Forms.TextBox
    Public WithEvents optCombineChar As System.Windows.Forms.RadioButton
    Public WithEvents optCombineNewLine As System.Windows.Forms.RadioButton
    Public WithEvents Label44 As System.Windows.Forms.Label
    Public WithEvents cmbQueryFramePosition As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtQueryX As System.Windows.Forms.TextBox
    Public WithEvents txtQueryY As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents txtOffsetX As System.Windows.Forms.TextBox
    Public WithEvents txtOffsetY As System.Windows.Forms.TextBox
    Public WithEvents Label94 As System.Windows.Forms.Label
    Public WithEvents Label95 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents txtNoFeatureFound As System.Windows.Forms.TextBox
    Public WithEvents chkNoFeatureFound As System.Windows.Forms.CheckBox
    Public WithEvents chkVisibleOnly As System.Windows.Forms.CheckBox
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents txtBufferDistance As System.Windows.Forms.TextBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents chkBuffer As System.Windows.Forms.CheckBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents lblQueryPointX As System.Windows.Forms.Label
    Public WithEvents lblOffsetPointX As System.Windows.Forms.Label
    Public WithEvents lblBufferDistance As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
End Class
