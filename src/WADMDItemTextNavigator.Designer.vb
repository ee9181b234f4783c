<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WADMDItemTextNavigator
    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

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

    Friend WithEvents cmbMDItems As com.sap.bi.et.wad.ui.Controls.BExImageListBox
    Friend WithEvents nudMDItem As com.sap.bi.et.wad.ui.Forms.NumericUpDown

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbMDItems = New com.sap.bi.et.wad.ui.Controls.BExImageListBox
        Me.nudMDItem = New com.sap.bi.et.wad.ui.Forms.NumericUpDown
        CType(Me.nudMDItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbMDItems
        '
        Me.cmbMDItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbMDItems.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbMDItems.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMDItems.Location = New System.Drawing.Point(1, 2)
        Me.cmbMDItems.Name = "cmbMDItems"
        Me.cmbMDItems.Size = New System.Drawing.Size(371, 21)
        Me.cmbMDItems.TabIndex = 20500
        '
        'nudMDItem
        '
        Me.nudMDItem.Location = New System.Drawing.Point(1, 2)
        Me.nudMDItem.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudMDItem.Name = "nudMDItem"
        Me.nudMDItem.Size = New System.Drawing.Size(20, 20)
        Me.nudMDItem.TabIndex = 3
        Me.nudMDItem.Visible = False
        '
        'WADMDItemTextNavigator
        '
        Me.Controls.Add(Me.cmbMDItems)
        Me.Controls.Add(Me.nudMDItem)
        Me.Name = "WADMDItemTextNavigator"
        Me.Size = New System.Drawing.Size(374, 26)
        CType(Me.nudMDItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
