<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFilters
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
        Me.lblKeywords = New System.Windows.Forms.Label()
        Me.chkNotifyAll = New System.Windows.Forms.CheckBox()
        Me.chkEmailSubject = New System.Windows.Forms.CheckBox()
        Me.txtEmailSubject = New System.Windows.Forms.TextBox()
        Me.chkEmailBody = New System.Windows.Forms.CheckBox()
        Me.txtEmailBody = New System.Windows.Forms.TextBox()
        Me.chkEmailFrom = New System.Windows.Forms.CheckBox()
        Me.txtEmailFrom = New System.Windows.Forms.TextBox()
        Me.chkContactLastName = New System.Windows.Forms.CheckBox()
        Me.txtContactLastName = New System.Windows.Forms.TextBox()
        Me.chkContactCompanyName = New System.Windows.Forms.CheckBox()
        Me.txtContactCompanyName = New System.Windows.Forms.TextBox()
        Me.chkContactCategories = New System.Windows.Forms.CheckBox()
        Me.txtContactCategories = New System.Windows.Forms.TextBox()
        Me.chkTaskSubject = New System.Windows.Forms.CheckBox()
        Me.txtTaskSubject = New System.Windows.Forms.TextBox()
        Me.chkTaskBody = New System.Windows.Forms.CheckBox()
        Me.txtTaskBody = New System.Windows.Forms.TextBox()
        Me.chkTaskAssignedTo = New System.Windows.Forms.CheckBox()
        Me.txtTaskAssignedTo = New System.Windows.Forms.TextBox()
        Me.chkAppointmentSubject = New System.Windows.Forms.CheckBox()
        Me.txtAppointmentSubject = New System.Windows.Forms.TextBox()
        Me.chkAppointmentBody = New System.Windows.Forms.CheckBox()
        Me.txtAppointmentBody = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkNotifyAll
        '
        Me.chkNotifyAll.AutoSize = True
        Me.chkNotifyAll.Location = New System.Drawing.Point(12, 12)
        Me.chkNotifyAll.Name = "chkNotifyAll"
        Me.chkNotifyAll.Size = New System.Drawing.Size(300, 17)
        Me.chkNotifyAll.TabIndex = 0
        Me.chkNotifyAll.Text = "Report &every change (the filters below are not used)"
        '
        'lblKeywords
        '
        Me.lblKeywords.Location = New System.Drawing.Point(12, 40)
        Me.lblKeywords.Name = "lblKeywords"
        Me.lblKeywords.Size = New System.Drawing.Size(440, 30)
        Me.lblKeywords.Text = "Otherwise report an item when a checked field holds one of its keywords (separate them with commas):"
        '
        'chkEmailSubject
        '
        Me.chkEmailSubject.Location = New System.Drawing.Point(12, 78)
        Me.chkEmailSubject.Name = "chkEmailSubject"
        Me.chkEmailSubject.Size = New System.Drawing.Size(150, 17)
        Me.chkEmailSubject.TabIndex = 1
        Me.chkEmailSubject.Text = "E-mail subject"
        '
        'txtEmailSubject
        '
        Me.txtEmailSubject.Location = New System.Drawing.Point(168, 76)
        Me.txtEmailSubject.Name = "txtEmailSubject"
        Me.txtEmailSubject.Size = New System.Drawing.Size(284, 20)
        Me.txtEmailSubject.TabIndex = 2
        '
        'chkEmailBody
        '
        Me.chkEmailBody.Location = New System.Drawing.Point(12, 104)
        Me.chkEmailBody.Name = "chkEmailBody"
        Me.chkEmailBody.Size = New System.Drawing.Size(150, 17)
        Me.chkEmailBody.TabIndex = 3
        Me.chkEmailBody.Text = "E-mail body"
        '
        'txtEmailBody
        '
        Me.txtEmailBody.Location = New System.Drawing.Point(168, 102)
        Me.txtEmailBody.Name = "txtEmailBody"
        Me.txtEmailBody.Size = New System.Drawing.Size(284, 20)
        Me.txtEmailBody.TabIndex = 4
        '
        'chkEmailFrom
        '
        Me.chkEmailFrom.Location = New System.Drawing.Point(12, 130)
        Me.chkEmailFrom.Name = "chkEmailFrom"
        Me.chkEmailFrom.Size = New System.Drawing.Size(150, 17)
        Me.chkEmailFrom.TabIndex = 5
        Me.chkEmailFrom.Text = "E-mail from"
        '
        'txtEmailFrom
        '
        Me.txtEmailFrom.Location = New System.Drawing.Point(168, 128)
        Me.txtEmailFrom.Name = "txtEmailFrom"
        Me.txtEmailFrom.Size = New System.Drawing.Size(284, 20)
        Me.txtEmailFrom.TabIndex = 6
        '
        'chkContactLastName
        '
        Me.chkContactLastName.Location = New System.Drawing.Point(12, 156)
        Me.chkContactLastName.Name = "chkContactLastName"
        Me.chkContactLastName.Size = New System.Drawing.Size(150, 17)
        Me.chkContactLastName.TabIndex = 7
        Me.chkContactLastName.Text = "Contact last name"
        '
        'txtContactLastName
        '
        Me.txtContactLastName.Location = New System.Drawing.Point(168, 154)
        Me.txtContactLastName.Name = "txtContactLastName"
        Me.txtContactLastName.Size = New System.Drawing.Size(284, 20)
        Me.txtContactLastName.TabIndex = 8
        '
        'chkContactCompanyName
        '
        Me.chkContactCompanyName.Location = New System.Drawing.Point(12, 182)
        Me.chkContactCompanyName.Name = "chkContactCompanyName"
        Me.chkContactCompanyName.Size = New System.Drawing.Size(150, 17)
        Me.chkContactCompanyName.TabIndex = 9
        Me.chkContactCompanyName.Text = "Contact company"
        '
        'txtContactCompanyName
        '
        Me.txtContactCompanyName.Location = New System.Drawing.Point(168, 180)
        Me.txtContactCompanyName.Name = "txtContactCompanyName"
        Me.txtContactCompanyName.Size = New System.Drawing.Size(284, 20)
        Me.txtContactCompanyName.TabIndex = 10
        '
        'chkContactCategories
        '
        Me.chkContactCategories.Location = New System.Drawing.Point(12, 208)
        Me.chkContactCategories.Name = "chkContactCategories"
        Me.chkContactCategories.Size = New System.Drawing.Size(150, 17)
        Me.chkContactCategories.TabIndex = 11
        Me.chkContactCategories.Text = "Contact categories"
        '
        'txtContactCategories
        '
        Me.txtContactCategories.Location = New System.Drawing.Point(168, 206)
        Me.txtContactCategories.Name = "txtContactCategories"
        Me.txtContactCategories.Size = New System.Drawing.Size(284, 20)
        Me.txtContactCategories.TabIndex = 12
        '
        'chkTaskSubject
        '
        Me.chkTaskSubject.Location = New System.Drawing.Point(12, 234)
        Me.chkTaskSubject.Name = "chkTaskSubject"
        Me.chkTaskSubject.Size = New System.Drawing.Size(150, 17)
        Me.chkTaskSubject.TabIndex = 13
        Me.chkTaskSubject.Text = "Task subject"
        '
        'txtTaskSubject
        '
        Me.txtTaskSubject.Location = New System.Drawing.Point(168, 232)
        Me.txtTaskSubject.Name = "txtTaskSubject"
        Me.txtTaskSubject.Size = New System.Drawing.Size(284, 20)
        Me.txtTaskSubject.TabIndex = 14
        '
        'chkTaskBody
        '
        Me.chkTaskBody.Location = New System.Drawing.Point(12, 260)
        Me.chkTaskBody.Name = "chkTaskBody"
        Me.chkTaskBody.Size = New System.Drawing.Size(150, 17)
        Me.chkTaskBody.TabIndex = 15
        Me.chkTaskBody.Text = "Task body"
        '
        'txtTaskBody
        '
        Me.txtTaskBody.Location = New System.Drawing.Point(168, 258)
        Me.txtTaskBody.Name = "txtTaskBody"
        Me.txtTaskBody.Size = New System.Drawing.Size(284, 20)
        Me.txtTaskBody.TabIndex = 16
        '
        'chkTaskAssignedTo
        '
        Me.chkTaskAssignedTo.Location = New System.Drawing.Point(12, 286)
        Me.chkTaskAssignedTo.Name = "chkTaskAssignedTo"
        Me.chkTaskAssignedTo.Size = New System.Drawing.Size(150, 17)
        Me.chkTaskAssignedTo.TabIndex = 17
        Me.chkTaskAssignedTo.Text = "Task assigned to"
        '
        'txtTaskAssignedTo
        '
        Me.txtTaskAssignedTo.Location = New System.Drawing.Point(168, 284)
        Me.txtTaskAssignedTo.Name = "txtTaskAssignedTo"
        Me.txtTaskAssignedTo.Size = New System.Drawing.Size(284, 20)
        Me.txtTaskAssignedTo.TabIndex = 18
        '
        'chkAppointmentSubject
        '
        Me.chkAppointmentSubject.Location = New System.Drawing.Point(12, 312)
        Me.chkAppointmentSubject.Name = "chkAppointmentSubject"
        Me.chkAppointmentSubject.Size = New System.Drawing.Size(150, 17)
        Me.chkAppointmentSubject.TabIndex = 19
        Me.chkAppointmentSubject.Text = "Appointment subject"
        '
        'txtAppointmentSubject
        '
        Me.txtAppointmentSubject.Location = New System.Drawing.Point(168, 310)
        Me.txtAppointmentSubject.Name = "txtAppointmentSubject"
        Me.txtAppointmentSubject.Size = New System.Drawing.Size(284, 20)
        Me.txtAppointmentSubject.TabIndex = 20
        '
        'chkAppointmentBody
        '
        Me.chkAppointmentBody.Location = New System.Drawing.Point(12, 338)
        Me.chkAppointmentBody.Name = "chkAppointmentBody"
        Me.chkAppointmentBody.Size = New System.Drawing.Size(150, 17)
        Me.chkAppointmentBody.TabIndex = 21
        Me.chkAppointmentBody.Text = "Appointment body"
        '
        'txtAppointmentBody
        '
        Me.txtAppointmentBody.Location = New System.Drawing.Point(168, 336)
        Me.txtAppointmentBody.Name = "txtAppointmentBody"
        Me.txtAppointmentBody.Size = New System.Drawing.Size(284, 20)
        Me.txtAppointmentBody.TabIndex = 22
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(296, 370)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 23
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(377, 370)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 24
        Me.cmdCancel.Text = "Cancel"
        '
        'frmFilters
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(464, 405)
        Me.Controls.Add(Me.chkNotifyAll)
        Me.Controls.Add(Me.lblKeywords)
        Me.Controls.Add(Me.chkEmailSubject)
        Me.Controls.Add(Me.txtEmailSubject)
        Me.Controls.Add(Me.chkEmailBody)
        Me.Controls.Add(Me.txtEmailBody)
        Me.Controls.Add(Me.chkEmailFrom)
        Me.Controls.Add(Me.txtEmailFrom)
        Me.Controls.Add(Me.chkContactLastName)
        Me.Controls.Add(Me.txtContactLastName)
        Me.Controls.Add(Me.chkContactCompanyName)
        Me.Controls.Add(Me.txtContactCompanyName)
        Me.Controls.Add(Me.chkContactCategories)
        Me.Controls.Add(Me.txtContactCategories)
        Me.Controls.Add(Me.chkTaskSubject)
        Me.Controls.Add(Me.txtTaskSubject)
        Me.Controls.Add(Me.chkTaskBody)
        Me.Controls.Add(Me.txtTaskBody)
        Me.Controls.Add(Me.chkTaskAssignedTo)
        Me.Controls.Add(Me.txtTaskAssignedTo)
        Me.Controls.Add(Me.chkAppointmentSubject)
        Me.Controls.Add(Me.txtAppointmentSubject)
        Me.Controls.Add(Me.chkAppointmentBody)
        Me.Controls.Add(Me.txtAppointmentBody)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFilters"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Watch Folders Filters"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblKeywords As System.Windows.Forms.Label
    Friend WithEvents chkNotifyAll As System.Windows.Forms.CheckBox
    Friend WithEvents chkEmailSubject As System.Windows.Forms.CheckBox
    Friend WithEvents txtEmailSubject As System.Windows.Forms.TextBox
    Friend WithEvents chkEmailBody As System.Windows.Forms.CheckBox
    Friend WithEvents txtEmailBody As System.Windows.Forms.TextBox
    Friend WithEvents chkEmailFrom As System.Windows.Forms.CheckBox
    Friend WithEvents txtEmailFrom As System.Windows.Forms.TextBox
    Friend WithEvents chkContactLastName As System.Windows.Forms.CheckBox
    Friend WithEvents txtContactLastName As System.Windows.Forms.TextBox
    Friend WithEvents chkContactCompanyName As System.Windows.Forms.CheckBox
    Friend WithEvents txtContactCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents chkContactCategories As System.Windows.Forms.CheckBox
    Friend WithEvents txtContactCategories As System.Windows.Forms.TextBox
    Friend WithEvents chkTaskSubject As System.Windows.Forms.CheckBox
    Friend WithEvents txtTaskSubject As System.Windows.Forms.TextBox
    Friend WithEvents chkTaskBody As System.Windows.Forms.CheckBox
    Friend WithEvents txtTaskBody As System.Windows.Forms.TextBox
    Friend WithEvents chkTaskAssignedTo As System.Windows.Forms.CheckBox
    Friend WithEvents txtTaskAssignedTo As System.Windows.Forms.TextBox
    Friend WithEvents chkAppointmentSubject As System.Windows.Forms.CheckBox
    Friend WithEvents txtAppointmentSubject As System.Windows.Forms.TextBox
    Friend WithEvents chkAppointmentBody As System.Windows.Forms.CheckBox
    Friend WithEvents txtAppointmentBody As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
