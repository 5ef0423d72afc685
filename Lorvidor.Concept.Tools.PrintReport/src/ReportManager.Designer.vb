<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ReportManager
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportManager))
        Me.ReportControl = New Axreportman.AxReportManX()
        CType(Me.ReportControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ReportControl
        '
        Me.ReportControl.Location = New System.Drawing.Point(12, 12)
        Me.ReportControl.Name = "ReportControl"
        Me.ReportControl.OcxState = CType(resources.GetObject("ReportControl.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ReportControl.Size = New System.Drawing.Size(75, 20)
        Me.ReportControl.TabIndex = 0
        '
        'ReportManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(269, 44)
        Me.Controls.Add(Me.ReportControl)
        Me.Name = "ReportManager"
        Me.Text = "ReportManager"
        CType(Me.ReportControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ReportControl As Axreportman.AxReportManX
End Class
