<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tabControl1 = New System.Windows.Forms.TabControl()
        Me.tabPage1 = New System.Windows.Forms.TabPage()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Check3rdButton = New System.Windows.Forms.Button()
        Me.CheckButton = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.comboBox1 = New System.Windows.Forms.ComboBox()
        Me.button6 = New System.Windows.Forms.Button()
        Me.textBox1 = New System.Windows.Forms.TextBox()
        Me.button1 = New System.Windows.Forms.Button()
        Me.tabPage2 = New System.Windows.Forms.TabPage()
        Me.TrackingCheckBox = New System.Windows.Forms.CheckBox()
        Me.OriginalRequestcheckBox = New System.Windows.Forms.CheckBox()
        Me.textBox2 = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.button2 = New System.Windows.Forms.Button()
        Me.tabPage3 = New System.Windows.Forms.TabPage()
        Me.button3 = New System.Windows.Forms.Button()
        Me.tabPage4 = New System.Windows.Forms.TabPage()
        Me.textBox4 = New System.Windows.Forms.TextBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.button4 = New System.Windows.Forms.Button()
        Me.tabPage5 = New System.Windows.Forms.TabPage()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.button5 = New System.Windows.Forms.Button()
        Me.tabPage6 = New System.Windows.Forms.TabPage()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.RichTextBox2 = New System.Windows.Forms.RichTextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.invoiceButton = New System.Windows.Forms.Button()
        Me.auditDataRadioButton = New System.Windows.Forms.RadioButton()
        Me.digestListRadioButton = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tabControl1.SuspendLayout()
        Me.tabPage1.SuspendLayout()
        Me.tabPage2.SuspendLayout()
        Me.tabPage3.SuspendLayout()
        Me.tabPage4.SuspendLayout()
        Me.tabPage5.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPage6.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.tabControl1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DataGridView1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.RichTextBox1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.RichTextBox2, 1, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 31.53846!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 68.46154!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 115.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(954, 506)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'tabControl1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.tabControl1, 2)
        Me.tabControl1.Controls.Add(Me.tabPage1)
        Me.tabControl1.Controls.Add(Me.tabPage2)
        Me.tabControl1.Controls.Add(Me.tabPage3)
        Me.tabControl1.Controls.Add(Me.tabPage4)
        Me.tabControl1.Controls.Add(Me.tabPage5)
        Me.tabControl1.Controls.Add(Me.tabPage6)
        Me.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabControl1.Location = New System.Drawing.Point(3, 3)
        Me.tabControl1.Name = "tabControl1"
        Me.tabControl1.SelectedIndex = 0
        Me.tabControl1.Size = New System.Drawing.Size(948, 117)
        Me.tabControl1.TabIndex = 5
        '
        'tabPage1
        '
        Me.tabPage1.Controls.Add(Me.Button10)
        Me.tabPage1.Controls.Add(Me.Check3rdButton)
        Me.tabPage1.Controls.Add(Me.CheckButton)
        Me.tabPage1.Controls.Add(Me.Button7)
        Me.tabPage1.Controls.Add(Me.RadioButton2)
        Me.tabPage1.Controls.Add(Me.RadioButton1)
        Me.tabPage1.Controls.Add(Me.comboBox1)
        Me.tabPage1.Controls.Add(Me.button6)
        Me.tabPage1.Controls.Add(Me.textBox1)
        Me.tabPage1.Controls.Add(Me.button1)
        Me.tabPage1.Location = New System.Drawing.Point(4, 22)
        Me.tabPage1.Name = "tabPage1"
        Me.tabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage1.Size = New System.Drawing.Size(940, 91)
        Me.tabPage1.TabIndex = 0
        Me.tabPage1.Text = "manageInvoice"
        Me.tabPage1.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Image = My.Resources.Resources.Actions_document_preview_icon
        Me.Button10.Location = New System.Drawing.Point(639, 26)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(39, 34)
        Me.Button10.TabIndex = 13
        Me.Button10.Text = "..."
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Check3rdButton
        '
        Me.Check3rdButton.Location = New System.Drawing.Point(683, 46)
        Me.Check3rdButton.Name = "Check3rdButton"
        Me.Check3rdButton.Size = New System.Drawing.Size(48, 34)
        Me.Check3rdButton.TabIndex = 12
        Me.Check3rdButton.Text = "3rd Check"
        Me.Check3rdButton.UseVisualStyleBackColor = True
        '
        'CheckButton
        '
        Me.CheckButton.Location = New System.Drawing.Point(683, 7)
        Me.CheckButton.Name = "CheckButton"
        Me.CheckButton.Size = New System.Drawing.Size(48, 34)
        Me.CheckButton.TabIndex = 11
        Me.CheckButton.Text = "Check"
        Me.CheckButton.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button7.Image = My.Resources.Resources.xsd
        Me.Button7.Location = New System.Drawing.Point(866, 12)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(62, 62)
        Me.Button7.TabIndex = 10
        Me.Button7.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(142, 47)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(91, 17)
        Me.RadioButton2.TabIndex = 9
        Me.RadioButton2.Text = "XML könyvtár"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(143, 22)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(63, 17)
        Me.RadioButton1.TabIndex = 8
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "XML fájl"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'comboBox1
        '
        Me.comboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBox1.FormattingEnabled = True
        Me.comboBox1.Items.AddRange(New Object() {"CREATE", "MODIFY", "STORNO", "ANNUL"})
        Me.comboBox1.Location = New System.Drawing.Point(735, 33)
        Me.comboBox1.Name = "comboBox1"
        Me.comboBox1.Size = New System.Drawing.Size(121, 21)
        Me.comboBox1.TabIndex = 7
        '
        'button6
        '
        Me.button6.Location = New System.Drawing.Point(596, 32)
        Me.button6.Name = "button6"
        Me.button6.Size = New System.Drawing.Size(39, 23)
        Me.button6.TabIndex = 6
        Me.button6.Text = "..."
        Me.button6.UseVisualStyleBackColor = True
        '
        'textBox1
        '
        Me.textBox1.Location = New System.Drawing.Point(243, 33)
        Me.textBox1.Name = "textBox1"
        Me.textBox1.Size = New System.Drawing.Size(344, 20)
        Me.textBox1.TabIndex = 5
        '
        'button1
        '
        Me.button1.Location = New System.Drawing.Point(32, 32)
        Me.button1.Name = "button1"
        Me.button1.Size = New System.Drawing.Size(100, 23)
        Me.button1.TabIndex = 3
        Me.button1.Text = "manageInvoice"
        Me.button1.UseVisualStyleBackColor = True
        '
        'tabPage2
        '
        Me.tabPage2.Controls.Add(Me.TrackingCheckBox)
        Me.tabPage2.Controls.Add(Me.OriginalRequestcheckBox)
        Me.tabPage2.Controls.Add(Me.textBox2)
        Me.tabPage2.Controls.Add(Me.label2)
        Me.tabPage2.Controls.Add(Me.button2)
        Me.tabPage2.Location = New System.Drawing.Point(4, 22)
        Me.tabPage2.Name = "tabPage2"
        Me.tabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage2.Size = New System.Drawing.Size(940, 91)
        Me.tabPage2.TabIndex = 1
        Me.tabPage2.Text = "queryInvoiceStatus"
        Me.tabPage2.UseVisualStyleBackColor = True
        '
        'TrackingCheckBox
        '
        Me.TrackingCheckBox.AutoSize = True
        Me.TrackingCheckBox.Location = New System.Drawing.Point(482, 34)
        Me.TrackingCheckBox.Name = "TrackingCheckBox"
        Me.TrackingCheckBox.Size = New System.Drawing.Size(95, 17)
        Me.TrackingCheckBox.TabIndex = 8
        Me.TrackingCheckBox.Text = "E-mail követés"
        Me.TrackingCheckBox.UseVisualStyleBackColor = True
        '
        'OriginalRequestcheckBox
        '
        Me.OriginalRequestcheckBox.AutoSize = True
        Me.OriginalRequestcheckBox.Location = New System.Drawing.Point(362, 35)
        Me.OriginalRequestcheckBox.Name = "OriginalRequestcheckBox"
        Me.OriginalRequestcheckBox.Size = New System.Drawing.Size(101, 17)
        Me.OriginalRequestcheckBox.TabIndex = 7
        Me.OriginalRequestcheckBox.Text = "OriginalRequest"
        Me.OriginalRequestcheckBox.UseVisualStyleBackColor = True
        '
        'textBox2
        '
        Me.textBox2.Location = New System.Drawing.Point(245, 33)
        Me.textBox2.Name = "textBox2"
        Me.textBox2.Size = New System.Drawing.Size(100, 20)
        Me.textBox2.TabIndex = 5
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(165, 37)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(77, 13)
        Me.label2.TabIndex = 4
        Me.label2.Text = "Tranzakció ID:"
        '
        'button2
        '
        Me.button2.Location = New System.Drawing.Point(32, 32)
        Me.button2.Name = "button2"
        Me.button2.Size = New System.Drawing.Size(120, 23)
        Me.button2.TabIndex = 3
        Me.button2.Text = "queryInvoiceStatus"
        Me.button2.UseVisualStyleBackColor = True
        '
        'tabPage3
        '
        Me.tabPage3.Controls.Add(Me.button3)
        Me.tabPage3.Location = New System.Drawing.Point(4, 22)
        Me.tabPage3.Name = "tabPage3"
        Me.tabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage3.Size = New System.Drawing.Size(940, 91)
        Me.tabPage3.TabIndex = 2
        Me.tabPage3.Text = "tokenExchange"
        Me.tabPage3.UseVisualStyleBackColor = True
        '
        'button3
        '
        Me.button3.Location = New System.Drawing.Point(32, 32)
        Me.button3.Name = "button3"
        Me.button3.Size = New System.Drawing.Size(100, 23)
        Me.button3.TabIndex = 3
        Me.button3.Text = "tokenExchange"
        Me.button3.UseVisualStyleBackColor = True
        '
        'tabPage4
        '
        Me.tabPage4.Controls.Add(Me.textBox4)
        Me.tabPage4.Controls.Add(Me.label4)
        Me.tabPage4.Controls.Add(Me.button4)
        Me.tabPage4.Location = New System.Drawing.Point(4, 22)
        Me.tabPage4.Name = "tabPage4"
        Me.tabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage4.Size = New System.Drawing.Size(940, 91)
        Me.tabPage4.TabIndex = 3
        Me.tabPage4.Text = "queryTaxPayer"
        Me.tabPage4.UseVisualStyleBackColor = True
        '
        'textBox4
        '
        Me.textBox4.Location = New System.Drawing.Point(204, 33)
        Me.textBox4.Name = "textBox4"
        Me.textBox4.Size = New System.Drawing.Size(108, 20)
        Me.textBox4.TabIndex = 5
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(147, 37)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(53, 13)
        Me.label4.TabIndex = 4
        Me.label4.Text = "Adószám:"
        '
        'button4
        '
        Me.button4.Location = New System.Drawing.Point(32, 32)
        Me.button4.Name = "button4"
        Me.button4.Size = New System.Drawing.Size(100, 23)
        Me.button4.TabIndex = 3
        Me.button4.Text = "queryTaxPayer"
        Me.button4.UseVisualStyleBackColor = True
        '
        'tabPage5
        '
        Me.tabPage5.Controls.Add(Me.digestListRadioButton)
        Me.tabPage5.Controls.Add(Me.auditDataRadioButton)
        Me.tabPage5.Controls.Add(Me.invoiceButton)
        Me.tabPage5.Controls.Add(Me.TextBox6)
        Me.tabPage5.Controls.Add(Me.TextBox5)
        Me.tabPage5.Controls.Add(Me.Label9)
        Me.tabPage5.Controls.Add(Me.Label8)
        Me.tabPage5.Controls.Add(Me.CheckBox1)
        Me.tabPage5.Controls.Add(Me.TextBox3)
        Me.tabPage5.Controls.Add(Me.NumericUpDown1)
        Me.tabPage5.Controls.Add(Me.Label7)
        Me.tabPage5.Controls.Add(Me.Label1)
        Me.tabPage5.Controls.Add(Me.button5)
        Me.tabPage5.Location = New System.Drawing.Point(4, 22)
        Me.tabPage5.Name = "tabPage5"
        Me.tabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage5.Size = New System.Drawing.Size(940, 91)
        Me.tabPage5.TabIndex = 4
        Me.tabPage5.Text = "queryInvoiceData"
        Me.tabPage5.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(561, 37)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(112, 17)
        Me.CheckBox1.TabIndex = 8
        Me.CheckBox1.Text = "Összes módosítás"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(435, 35)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(100, 20)
        Me.TextBox3.TabIndex = 7
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(254, 35)
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(64, 20)
        Me.NumericUpDown1.TabIndex = 6
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(342, 39)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(77, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Számla száma:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(185, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Lap száma:"
        '
        'button5
        '
        Me.button5.Location = New System.Drawing.Point(32, 34)
        Me.button5.Name = "button5"
        Me.button5.Size = New System.Drawing.Size(100, 23)
        Me.button5.TabIndex = 3
        Me.button5.Text = "queryInvoiceData"
        Me.button5.UseVisualStyleBackColor = True
        '
        'tabPage6
        '
        Me.tabPage6.Controls.Add(Me.Button9)
        Me.tabPage6.Controls.Add(Me.Label6)
        Me.tabPage6.Controls.Add(Me.Label5)
        Me.tabPage6.Controls.Add(Me.Label3)
        Me.tabPage6.Location = New System.Drawing.Point(4, 22)
        Me.tabPage6.Name = "tabPage6"
        Me.tabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage6.Size = New System.Drawing.Size(940, 91)
        Me.tabPage6.TabIndex = 5
        Me.tabPage6.Text = "Verzió"
        Me.tabPage6.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(268, 32)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(75, 23)
        Me.Button9.TabIndex = 3
        Me.Button9.Text = "Beállítások"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(22, 62)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(39, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Label6"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(22, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Label5"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Label3"
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TableLayoutPanel1.SetColumnSpan(Me.DataGridView1, 2)
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(3, 393)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(948, 110)
        Me.DataGridView1.TabIndex = 6
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox1.Location = New System.Drawing.Point(3, 126)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(471, 261)
        Me.RichTextBox1.TabIndex = 7
        Me.RichTextBox1.Text = ""
        '
        'RichTextBox2
        '
        Me.RichTextBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox2.Location = New System.Drawing.Point(480, 126)
        Me.RichTextBox2.Name = "RichTextBox2"
        Me.RichTextBox2.Size = New System.Drawing.Size(471, 261)
        Me.RichTextBox2.TabIndex = 8
        Me.RichTextBox2.Text = ""
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(695, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(71, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "cuurentPage:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(689, 61)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "availablePage:"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(772, 19)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.ReadOnly = True
        Me.TextBox5.Size = New System.Drawing.Size(52, 20)
        Me.TextBox5.TabIndex = 11
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(772, 58)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.ReadOnly = True
        Me.TextBox6.Size = New System.Drawing.Size(52, 20)
        Me.TextBox6.TabIndex = 12
        '
        'invoiceButton
        '
        Me.invoiceButton.Enabled = False
        Me.invoiceButton.Location = New System.Drawing.Point(849, 12)
        Me.invoiceButton.Name = "invoiceButton"
        Me.invoiceButton.Size = New System.Drawing.Size(75, 23)
        Me.invoiceButton.TabIndex = 13
        Me.invoiceButton.Text = "Invoice"
        Me.invoiceButton.UseVisualStyleBackColor = True
        '
        'auditDataRadioButton
        '
        Me.auditDataRadioButton.AutoSize = True
        Me.auditDataRadioButton.Location = New System.Drawing.Point(849, 41)
        Me.auditDataRadioButton.Name = "auditDataRadioButton"
        Me.auditDataRadioButton.Size = New System.Drawing.Size(71, 17)
        Me.auditDataRadioButton.TabIndex = 14
        Me.auditDataRadioButton.Text = "auditData"
        Me.auditDataRadioButton.UseVisualStyleBackColor = True
        '
        'digestListRadioButton
        '
        Me.digestListRadioButton.AutoSize = True
        Me.digestListRadioButton.Checked = True
        Me.digestListRadioButton.Location = New System.Drawing.Point(849, 64)
        Me.digestListRadioButton.Name = "digestListRadioButton"
        Me.digestListRadioButton.Size = New System.Drawing.Size(69, 17)
        Me.digestListRadioButton.TabIndex = 15
        Me.digestListRadioButton.TabStop = True
        Me.digestListRadioButton.Text = "digestList"
        Me.digestListRadioButton.UseVisualStyleBackColor = True
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(954, 506)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "Main"
        Me.Text = "Onlineszamla példaprogram VB .NET"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.tabControl1.ResumeLayout(False)
        Me.tabPage1.ResumeLayout(False)
        Me.tabPage1.PerformLayout()
        Me.tabPage2.ResumeLayout(False)
        Me.tabPage2.PerformLayout()
        Me.tabPage3.ResumeLayout(False)
        Me.tabPage4.ResumeLayout(False)
        Me.tabPage4.PerformLayout()
        Me.tabPage5.ResumeLayout(False)
        Me.tabPage5.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPage6.ResumeLayout(False)
        Me.tabPage6.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents tabControl1 As System.Windows.Forms.TabControl
    Private WithEvents tabPage1 As System.Windows.Forms.TabPage
    Private WithEvents comboBox1 As System.Windows.Forms.ComboBox
    Private WithEvents button6 As System.Windows.Forms.Button
    Private WithEvents textBox1 As System.Windows.Forms.TextBox
    Private WithEvents button1 As System.Windows.Forms.Button
    Private WithEvents tabPage2 As System.Windows.Forms.TabPage
    Private WithEvents textBox2 As System.Windows.Forms.TextBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents button2 As System.Windows.Forms.Button
    Private WithEvents tabPage3 As System.Windows.Forms.TabPage
    Private WithEvents button3 As System.Windows.Forms.Button
    Private WithEvents tabPage4 As System.Windows.Forms.TabPage
    Private WithEvents textBox4 As System.Windows.Forms.TextBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents button4 As System.Windows.Forms.Button
    Private WithEvents tabPage5 As System.Windows.Forms.TabPage
    Private WithEvents button5 As System.Windows.Forms.Button
    Private WithEvents tabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox2 As System.Windows.Forms.RichTextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Private WithEvents OriginalRequestcheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Private WithEvents CheckButton As System.Windows.Forms.Button
    Private WithEvents Check3rdButton As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents TrackingCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents invoiceButton As System.Windows.Forms.Button
    Friend WithEvents digestListRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents auditDataRadioButton As System.Windows.Forms.RadioButton

End Class
