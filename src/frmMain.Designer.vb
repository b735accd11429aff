Namespace Evolution

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents bFind As System.Windows.Forms.Button
    Friend WithEvents dlgFind As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents dlgFindFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents btrans As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents prgForm As System.Windows.Forms.ProgressBar
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtcount As System.Windows.Forms.Label
    Friend WithEvents mCount As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbModules As System.Windows.Forms.ListBox
    Friend WithEvents lbForms As System.Windows.Forms.ListBox
    Friend WithEvents prgMain As System.Windows.Forms.ProgressBar
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnConvertTB As System.Windows.Forms.MenuItem
    Friend WithEvents mnDAO As System.Windows.Forms.MenuItem
    Friend WithEvents bOutPath As System.Windows.Forms.Button
    Friend WithEvents sBar As System.Windows.Forms.StatusBar
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents bClear As System.Windows.Forms.Button
    Friend WithEvents bAll As System.Windows.Forms.Button
    Friend WithEvents MnDAL As System.Windows.Forms.MenuItem
    Friend WithEvents MnInitStrings As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.bFind = New System.Windows.Forms.Button()
        Me.dlgFind = New System.Windows.Forms.OpenFileDialog()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.mnConvertTB = New System.Windows.Forms.MenuItem()
        Me.mnDAO = New System.Windows.Forms.MenuItem()
        Me.MnDAL = New System.Windows.Forms.MenuItem()
        Me.MnInitStrings = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.dlgFindFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.bOutPath = New System.Windows.Forms.Button()
        Me.btrans = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.prgForm = New System.Windows.Forms.ProgressBar()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtcount = New System.Windows.Forms.Label()
        Me.mCount = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbModules = New System.Windows.Forms.ListBox()
        Me.lbForms = New System.Windows.Forms.ListBox()
        Me.prgMain = New System.Windows.Forms.ProgressBar()
        Me.sBar = New System.Windows.Forms.StatusBar()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.bClear = New System.Windows.Forms.Button()
        Me.bAll = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtName
        '
        Me.txtName.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtName.Location = New System.Drawing.Point(80, 10)
        Me.txtName.Name = "txtName"
        Me.txtName.ReadOnly = True
        Me.txtName.Size = New System.Drawing.Size(301, 20)
        Me.txtName.TabIndex = 0
        '
        'bFind
        '
        Me.bFind.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bFind.Location = New System.Drawing.Point(384, 8)
        Me.bFind.Name = "bFind"
        Me.bFind.Size = New System.Drawing.Size(29, 23)
        Me.bFind.TabIndex = 1
        Me.bFind.Text = "..."
        Me.bFind.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem6, Me.MenuItem4})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem3})
        Me.MenuItem1.Text = "Main"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "Begin Conversion"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "Exit"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnConvertTB, Me.mnDAO, Me.MnDAL, Me.MnInitStrings})
        Me.MenuItem6.Text = "Options"
        '
        'mnConvertTB
        '
        Me.mnConvertTB.Index = 0
        Me.mnConvertTB.Text = "Convert Flat Text Boxes to Labels"
        '
        'mnDAO
        '
        Me.mnDAO.Index = 1
        Me.mnDAO.Text = "Convert DAO to ADO.NET"
        '
        'MnDAL
        '
        Me.MnDAL.Index = 2
        Me.MnDAL.Text = "Convert DAO to Generic DAL"
        '
        'MnInitStrings
        '
        Me.MnInitStrings.Index = 3
        Me.MnInitStrings.Text = "Initialise Strings as String.Empty"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5})
        Me.MenuItem4.Text = "Help"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.Text = "About"
        '
        'dlgFindFolder
        '
        Me.dlgFindFolder.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'txtPath
        '
        Me.txtPath.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtPath.Location = New System.Drawing.Point(80, 34)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.ReadOnly = True
        Me.txtPath.Size = New System.Drawing.Size(301, 20)
        Me.txtPath.TabIndex = 17
        '
        'bOutPath
        '
        Me.bOutPath.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bOutPath.Location = New System.Drawing.Point(384, 34)
        Me.bOutPath.Name = "bOutPath"
        Me.bOutPath.Size = New System.Drawing.Size(29, 23)
        Me.bOutPath.TabIndex = 18
        Me.bOutPath.Text = "..."
        '
        'btrans
        '
        Me.btrans.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btrans.Location = New System.Drawing.Point(272, 199)
        Me.btrans.Name = "btrans"
        Me.btrans.Size = New System.Drawing.Size(144, 24)
        Me.btrans.TabIndex = 30
        Me.btrans.Text = "Convert"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 278)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 15)
        Me.Label8.TabIndex = 56
        Me.Label8.Text = "Overall"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 254)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 22)
        Me.Label7.TabIndex = 55
        Me.Label7.Text = "Form/Module"
        '
        'prgForm
        '
        Me.prgForm.Location = New System.Drawing.Point(80, 254)
        Me.prgForm.Name = "prgForm"
        Me.prgForm.Size = New System.Drawing.Size(312, 15)
        Me.prgForm.TabIndex = 54
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 230)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 22)
        Me.Label6.TabIndex = 53
        Me.Label6.Text = "Progress"
        '
        'txtcount
        '
        Me.txtcount.Location = New System.Drawing.Point(56, 58)
        Me.txtcount.Name = "txtcount"
        Me.txtcount.Size = New System.Drawing.Size(56, 16)
        Me.txtcount.TabIndex = 52
        '
        'mCount
        '
        Me.mCount.Location = New System.Drawing.Point(272, 58)
        Me.mCount.Name = "mCount"
        Me.mCount.Size = New System.Drawing.Size(48, 16)
        Me.mCount.TabIndex = 51
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(218, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 16)
        Me.Label3.TabIndex = 49
        Me.Label3.Text = "Modules:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 16)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "Forms:"
        '
        'lbModules
        '
        Me.lbModules.Location = New System.Drawing.Point(216, 74)
        Me.lbModules.Name = "lbModules"
        Me.lbModules.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbModules.Size = New System.Drawing.Size(200, 121)
        Me.lbModules.TabIndex = 47
        '
        'lbForms
        '
        Me.lbForms.Location = New System.Drawing.Point(8, 74)
        Me.lbForms.Name = "lbForms"
        Me.lbForms.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbForms.Size = New System.Drawing.Size(200, 121)
        Me.lbForms.TabIndex = 44
        '
        'prgMain
        '
        Me.prgMain.Location = New System.Drawing.Point(80, 278)
        Me.prgMain.Name = "prgMain"
        Me.prgMain.Size = New System.Drawing.Size(312, 15)
        Me.prgMain.TabIndex = 45
        '
        'sBar
        '
        Me.sBar.Location = New System.Drawing.Point(0, 301)
        Me.sBar.Name = "sBar"
        Me.sBar.Size = New System.Drawing.Size(442, 22)
        Me.sBar.SizingGrip = False
        Me.sBar.TabIndex = 57
        Me.sBar.Text = "Ready"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(0, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 23)
        Me.Label5.TabIndex = 59
        Me.Label5.Text = "MDB Location:"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(0, 34)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 23)
        Me.Label9.TabIndex = 60
        Me.Label9.Text = "Save in:"
        '
        'bClear
        '
        Me.bClear.Location = New System.Drawing.Point(101, 199)
        Me.bClear.Name = "bClear"
        Me.bClear.Size = New System.Drawing.Size(88, 23)
        Me.bClear.TabIndex = 61
        Me.bClear.Text = "Clear All"
        '
        'bAll
        '
        Me.bAll.Location = New System.Drawing.Point(10, 199)
        Me.bAll.Name = "bAll"
        Me.bAll.Size = New System.Drawing.Size(88, 23)
        Me.bAll.TabIndex = 62
        Me.bAll.Text = "Select All"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 323)
        Me.Controls.Add(Me.bAll)
        Me.Controls.Add(Me.bClear)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.sBar)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.prgForm)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtcount)
        Me.Controls.Add(Me.mCount)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lbModules)
        Me.Controls.Add(Me.lbForms)
        Me.Controls.Add(Me.prgMain)
        Me.Controls.Add(Me.bOutPath)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.bFind)
        Me.Controls.Add(Me.btrans)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Welbezo MSAccess 2007 Converter V1.1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

End Namespace
