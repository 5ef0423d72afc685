<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.LogList = New System.Windows.Forms.ListView()
        Me.LogListMessageCol = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.NotifyIconMenu = New System.Windows.Forms.ContextMenu()
        Me.NotifyIconMenuOpenItem = New System.Windows.Forms.MenuItem()
        Me.NotifyIconMenuSeparator = New System.Windows.Forms.MenuItem()
        Me.NotifyIconMenuExitItem = New System.Windows.Forms.MenuItem()
        Me.LogImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout
        '
        'LogList
        '
        Me.LogList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.LogListMessageCol})
        Me.LogList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogList.FullRowSelect = true
        Me.LogList.GridLines = true
        Me.LogList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LogList.Location = New System.Drawing.Point(0, 0)
        Me.LogList.MultiSelect = false
        Me.LogList.Name = "LogList"
        Me.LogList.Size = New System.Drawing.Size(817, 348)
        Me.LogList.StateImageList = Me.LogImageList
        Me.LogList.TabIndex = 2
        Me.LogList.UseCompatibleStateImageBehavior = false
        Me.LogList.View = System.Windows.Forms.View.Details
        '
        'LogListMessageCol
        '
        Me.LogListMessageCol.Width = 250
        '
        'NotifyIcon
        '
        Me.NotifyIcon.Icon = CType(resources.GetObject("NotifyIcon.Icon"),System.Drawing.Icon)
        Me.NotifyIcon.Text = "Lorvidor Concept PrintReport"
        Me.NotifyIcon.Visible = true
        '
        'NotifyIconMenu
        '
        Me.NotifyIconMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.NotifyIconMenuOpenItem, Me.NotifyIconMenuSeparator, Me.NotifyIconMenuExitItem})
        '
        'NotifyIconMenuOpenItem
        '
        Me.NotifyIconMenuOpenItem.DefaultItem = true
        Me.NotifyIconMenuOpenItem.Index = 0
        Me.NotifyIconMenuOpenItem.Text = "&Apri MailClient"
        '
        'NotifyIconMenuSeparator
        '
        Me.NotifyIconMenuSeparator.Index = 1
        Me.NotifyIconMenuSeparator.Text = "-"
        '
        'NotifyIconMenuExitItem
        '
        Me.NotifyIconMenuExitItem.Index = 2
        Me.NotifyIconMenuExitItem.Text = "&Esci"
        '
        'LogImageList
        '
        Me.LogImageList.ImageStream = CType(resources.GetObject("LogImageList.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.LogImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.LogImageList.Images.SetKeyName(0, "information")
        Me.LogImageList.Images.SetKeyName(1, "sign_warning")
        Me.LogImageList.Images.SetKeyName(2, "error")
        Me.LogImageList.Images.SetKeyName(3, "mail")
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(817, 348)
        Me.Controls.Add(Me.LogList)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "Main"
        Me.Text = "Lorvidor Concept PrintReport"
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents LogList As System.Windows.Forms.ListView
    Friend WithEvents LogListMessageCol As System.Windows.Forms.ColumnHeader
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents NotifyIconMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents NotifyIconMenuOpenItem As System.Windows.Forms.MenuItem
    Friend WithEvents NotifyIconMenuSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents NotifyIconMenuExitItem As System.Windows.Forms.MenuItem
    Friend WithEvents LogImageList As System.Windows.Forms.ImageList
End Class
