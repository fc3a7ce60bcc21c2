<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGLAV
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGLAV))
        Me.dlgOPEN = New System.Windows.Forms.OpenFileDialog
        Me.btnOPEN = New System.Windows.Forms.Button
        Me.btnHELP = New System.Windows.Forms.Button
        Me.btnEXIT = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'dlgOPEN
        '
        Me.dlgOPEN.FileName = "*.*"
        resources.ApplyResources(Me.dlgOPEN, "dlgOPEN")
        Me.dlgOPEN.Multiselect = True
        '
        'btnOPEN
        '
        Me.btnOPEN.AccessibleDescription = Nothing
        Me.btnOPEN.AccessibleName = Nothing
        resources.ApplyResources(Me.btnOPEN, "btnOPEN")
        Me.btnOPEN.BackgroundImage = Nothing
        Me.btnOPEN.Name = "btnOPEN"
        Me.btnOPEN.UseVisualStyleBackColor = True
        '
        'btnHELP
        '
        Me.btnHELP.AccessibleDescription = Nothing
        Me.btnHELP.AccessibleName = Nothing
        resources.ApplyResources(Me.btnHELP, "btnHELP")
        Me.btnHELP.BackgroundImage = Nothing
        Me.btnHELP.Name = "btnHELP"
        Me.btnHELP.UseVisualStyleBackColor = True
        '
        'btnEXIT
        '
        Me.btnEXIT.AccessibleDescription = Nothing
        Me.btnEXIT.AccessibleName = Nothing
        resources.ApplyResources(Me.btnEXIT, "btnEXIT")
        Me.btnEXIT.BackgroundImage = Nothing
        Me.btnEXIT.Name = "btnEXIT"
        Me.btnEXIT.UseVisualStyleBackColor = True
        '
        'frmGLAV
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.btnEXIT)
        Me.Controls.Add(Me.btnHELP)
        Me.Controls.Add(Me.btnOPEN)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGLAV"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dlgOPEN As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnOPEN As System.Windows.Forms.Button
    Friend WithEvents btnHELP As System.Windows.Forms.Button
    Friend WithEvents btnEXIT As System.Windows.Forms.Button

End Class
