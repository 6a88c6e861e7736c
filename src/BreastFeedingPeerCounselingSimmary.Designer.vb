<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BreastFeedingPeerCounselingSimmary
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Simple_Popup

    'Form overrides dispose to clean up the component list.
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
        Me.btnPrintSummary = New System.Windows.Forms.Button
        Me.btnPrintVisitForm = New System.Windows.Forms.Button
        Me.lblCurrentDate = New System.Windows.Forms.Label
        Me.lblCurrentDataData = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.lblNameDataval = New System.Windows.Forms.Label
        Me.lblCategoryData = New System.Windows.Forms.Label
        Me.lblCategory = New System.Windows.Forms.Label
        Me.lblLAClinicData = New System.Windows.Forms.Label
        Me.lblLAClinic = New System.Windows.Forms.Label
        Me.lblFamilyID = New System.Windows.Forms.Label
        Me.lblFamilyIDData = New System.Windows.Forms.Label
        Me.lblDeliveryDateData = New System.Windows.Forms.Label
        Me.lblDeliveryDate = New System.Windows.Forms.Label
        Me.lblAgeData = New System.Windows.Forms.Label
        Me.lblAge = New System.Windows.Forms.Label
        Me.lblPhoneData = New System.Windows.Forms.Label
        Me.lblPhone = New System.Windows.Forms.Label
        Me.lblAddressData = New System.Windows.Forms.Label
        Me.lblAddress = New System.Windows.Forms.Label
        Me.pnlContact = New System.Windows.Forms.Panel
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar
        Me._printDocument = New System.Drawing.Printing.PrintDocument
        Me.pdvisit = New System.Drawing.Printing.PrintDocument
        Me.hpHelp = New System.Windows.Forms.HelpProvider
        Me.pnlContact.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblModifiedUser
        '
        Me.lblModifiedUser.Location = New System.Drawing.Point(9, 118)
        Me.lblModifiedUser.Size = New System.Drawing.Size(33, 20)
        '
        'lblModifiedDate
        '
        Me.lblModifiedDate.Location = New System.Drawing.Point(9, 138)
        Me.lblModifiedDate.Size = New System.Drawing.Size(18, 12)
        '
        'btnPrintSummary
        '
        Me.btnPrintSummary.Location = New System.Drawing.Point(12, 33)
        Me.btnPrintSummary.Name = "btnPrintSummary"
        Me.btnPrintSummary.Size = New System.Drawing.Size(105, 23)
        Me.btnPrintSummary.TabIndex = 6
        Me.btnPrintSummary.Text = "Print Full Summary"
        Me.btnPrintSummary.UseVisualStyleBackColor = True
        '
        'btnPrintVisitForm
        '
        Me.btnPrintVisitForm.Location = New System.Drawing.Point(12, 62)
        Me.btnPrintVisitForm.Name = "btnPrintVisitForm"
        Me.btnPrintVisitForm.Size = New System.Drawing.Size(105, 23)
        Me.btnPrintVisitForm.TabIndex = 7
        Me.btnPrintVisitForm.Text = "Print Visit Form"
        Me.btnPrintVisitForm.UseVisualStyleBackColor = True
        '
        'lblCurrentDate
        '
        Me.lblCurrentDate.AutoSize = True
        Me.lblCurrentDate.Location = New System.Drawing.Point(19, 8)
        Me.lblCurrentDate.Name = "lblCurrentDate"
        Me.lblCurrentDate.Size = New System.Drawing.Size(34, 13)
        Me.lblCurrentDate.TabIndex = 8
        Me.lblCurrentDate.Text = "Date:"
        Me.lblCurrentDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCurrentDataData
        '
        Me.lblCurrentDataData.AutoSize = True
        Me.lblCurrentDataData.Location = New System.Drawing.Point(59, 8)
        Me.lblCurrentDataData.Name = "lblCurrentDataData"
        Me.lblCurrentDataData.Size = New System.Drawing.Size(0, 13)
        Me.lblCurrentDataData.TabIndex = 9
        Me.lblCurrentDataData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(15, 31)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(38, 13)
        Me.lblName.TabIndex = 10
        Me.lblName.Text = "Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNameDataval
        '
        Me.lblNameDataval.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lblNameDataval.Location = New System.Drawing.Point(59, 31)
        Me.lblNameDataval.Name = "lblNameDataval"
        Me.lblNameDataval.Size = New System.Drawing.Size(0, 13)
        Me.lblNameDataval.TabIndex = 11
        Me.lblNameDataval.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCategoryData
        '
        Me.lblCategoryData.AutoSize = True
        Me.lblCategoryData.Location = New System.Drawing.Point(400, 31)
        Me.lblCategoryData.Name = "lblCategoryData"
        Me.lblCategoryData.Size = New System.Drawing.Size(0, 13)
        Me.lblCategoryData.TabIndex = 13
        Me.lblCategoryData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCategory
        '
        Me.lblCategory.AutoSize = True
        Me.lblCategory.Location = New System.Drawing.Point(338, 31)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(56, 13)
        Me.lblCategory.TabIndex = 12
        Me.lblCategory.Text = "Category:"
        Me.lblCategory.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLAClinicData
        '
        Me.lblLAClinicData.AutoSize = True
        Me.lblLAClinicData.Location = New System.Drawing.Point(59, 51)
        Me.lblLAClinicData.Name = "lblLAClinicData"
        Me.lblLAClinicData.Size = New System.Drawing.Size(0, 13)
        Me.lblLAClinicData.TabIndex = 15
        Me.lblLAClinicData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLAClinic
        '
        Me.lblLAClinic.AutoSize = True
        Me.lblLAClinic.Location = New System.Drawing.Point(2, 51)
        Me.lblLAClinic.Name = "lblLAClinic"
        Me.lblLAClinic.Size = New System.Drawing.Size(51, 13)
        Me.lblLAClinic.TabIndex = 14
        Me.lblLAClinic.Text = "LA-Clinic:"
        Me.lblLAClinic.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFamilyID
        '
        Me.lblFamilyID.AutoSize = True
        Me.lblFamilyID.Location = New System.Drawing.Point(176, 51)
        Me.lblFamilyID.Name = "lblFamilyID"
        Me.lblFamilyID.Size = New System.Drawing.Size(55, 13)
        Me.lblFamilyID.TabIndex = 16
        Me.lblFamilyID.Text = "Family ID:"
        Me.lblFamilyID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFamilyIDData
        '
        Me.lblFamilyIDData.Location = New System.Drawing.Point(237, 51)
        Me.lblFamilyIDData.Name = "lblFamilyIDData"
        Me.lblFamilyIDData.Size = New System.Drawing.Size(53, 13)
        Me.lblFamilyIDData.TabIndex = 17
        Me.lblFamilyIDData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDeliveryDateData
        '
        Me.lblDeliveryDateData.AutoSize = True
        Me.lblDeliveryDateData.Location = New System.Drawing.Point(400, 51)
        Me.lblDeliveryDateData.Name = "lblDeliveryDateData"
        Me.lblDeliveryDateData.Size = New System.Drawing.Size(0, 13)
        Me.lblDeliveryDateData.TabIndex = 19
        Me.lblDeliveryDateData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDeliveryDate
        '
        Me.lblDeliveryDate.AutoSize = True
        Me.lblDeliveryDate.Location = New System.Drawing.Point(363, 50)
        Me.lblDeliveryDate.Name = "lblDeliveryDate"
        Me.lblDeliveryDate.Size = New System.Drawing.Size(32, 13)
        Me.lblDeliveryDate.TabIndex = 18
        Me.lblDeliveryDate.Text = "ADD:"
        Me.lblDeliveryDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAgeData
        '
        Me.lblAgeData.AutoSize = True
        Me.lblAgeData.Location = New System.Drawing.Point(59, 72)
        Me.lblAgeData.Name = "lblAgeData"
        Me.lblAgeData.Size = New System.Drawing.Size(0, 13)
        Me.lblAgeData.TabIndex = 21
        Me.lblAgeData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAge
        '
        Me.lblAge.AutoSize = True
        Me.lblAge.Location = New System.Drawing.Point(23, 72)
        Me.lblAge.Name = "lblAge"
        Me.lblAge.Size = New System.Drawing.Size(30, 13)
        Me.lblAge.TabIndex = 20
        Me.lblAge.Text = "Age:"
        Me.lblAge.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPhoneData
        '
        Me.lblPhoneData.AutoSize = True
        Me.lblPhoneData.Location = New System.Drawing.Point(399, 72)
        Me.lblPhoneData.Name = "lblPhoneData"
        Me.lblPhoneData.Size = New System.Drawing.Size(0, 13)
        Me.lblPhoneData.TabIndex = 23
        Me.lblPhoneData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPhone
        '
        Me.lblPhone.AutoSize = True
        Me.lblPhone.Location = New System.Drawing.Point(344, 72)
        Me.lblPhone.Name = "lblPhone"
        Me.lblPhone.Size = New System.Drawing.Size(52, 13)
        Me.lblPhone.TabIndex = 22
        Me.lblPhone.Text = "Phone #:"
        Me.lblPhone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAddressData
        '
        Me.lblAddressData.AutoSize = True
        Me.lblAddressData.Location = New System.Drawing.Point(59, 90)
        Me.lblAddressData.Name = "lblAddressData"
        Me.lblAddressData.Size = New System.Drawing.Size(0, 13)
        Me.lblAddressData.TabIndex = 25
        Me.lblAddressData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.Location = New System.Drawing.Point(3, 90)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(50, 13)
        Me.lblAddress.TabIndex = 24
        Me.lblAddress.Text = "Address:"
        Me.lblAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlContact
        '
        Me.pnlContact.AutoScroll = True
        Me.pnlContact.AutoSize = True
        Me.pnlContact.Controls.Add(Me.lblPhone)
        Me.pnlContact.Controls.Add(Me.lblCurrentDate)
        Me.pnlContact.Controls.Add(Me.lblCurrentDataData)
        Me.pnlContact.Controls.Add(Me.lblName)
        Me.pnlContact.Controls.Add(Me.lblNameDataval)
        Me.pnlContact.Controls.Add(Me.lblCategory)
        Me.pnlContact.Controls.Add(Me.lblCategoryData)
        Me.pnlContact.Controls.Add(Me.lblLAClinic)
        Me.pnlContact.Controls.Add(Me.lblLAClinicData)
        Me.pnlContact.Controls.Add(Me.lblFamilyID)
        Me.pnlContact.Controls.Add(Me.lblFamilyIDData)
        Me.pnlContact.Controls.Add(Me.lblDeliveryDate)
        Me.pnlContact.Controls.Add(Me.lblDeliveryDateData)
        Me.pnlContact.Controls.Add(Me.lblAge)
        Me.pnlContact.Controls.Add(Me.lblAgeData)
        Me.pnlContact.Controls.Add(Me.lblPhoneData)
        Me.pnlContact.Controls.Add(Me.lblAddress)
        Me.pnlContact.Controls.Add(Me.lblAddressData)
        Me.pnlContact.Location = New System.Drawing.Point(123, 12)
        Me.pnlContact.Name = "pnlContact"
        Me.pnlContact.Size = New System.Drawing.Size(537, 306)
        Me.pnlContact.TabIndex = 53
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Location = New System.Drawing.Point(674, 1)
        Me.VScrollBar1.MaximumSize = New System.Drawing.Size(18, 590)
        Me.VScrollBar1.MinimumSize = New System.Drawing.Size(18, 594)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(18, 594)
        Me.VScrollBar1.TabIndex = 54
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'BreastFeedingPeerCounselingSimmary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(693, 598)
        Me.Controls.Add(Me.VScrollBar1)
        Me.Controls.Add(Me.pnlContact)
        Me.Controls.Add(Me.btnPrintVisitForm)
        Me.Controls.Add(Me.btnPrintSummary)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Assessment_Panels/BF_PC_Documentation_Summary_Pop-up_Win" & _
                "dow.htm")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "BreastFeedingPeerCounselingSimmary"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.Text = "Summary"
        Me.Controls.SetChildIndex(Me.btnPrintSummary, 0)
        Me.Controls.SetChildIndex(Me.btnPrintVisitForm, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedDate, 0)
        Me.Controls.SetChildIndex(Me.pnlContact, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.Controls.SetChildIndex(Me.VScrollBar1, 0)
        Me.pnlContact.ResumeLayout(False)
        Me.pnlContact.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnPrintSummary As System.Windows.Forms.Button
    Friend WithEvents btnPrintVisitForm As System.Windows.Forms.Button
    Friend WithEvents lblCurrentDate As System.Windows.Forms.Label
    Friend WithEvents lblCurrentDataData As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblNameDataval As System.Windows.Forms.Label
    Friend WithEvents lblCategoryData As System.Windows.Forms.Label
    Friend WithEvents lblCategory As System.Windows.Forms.Label
    Friend WithEvents lblLAClinicData As System.Windows.Forms.Label
    Friend WithEvents lblLAClinic As System.Windows.Forms.Label
    Friend WithEvents lblFamilyID As System.Windows.Forms.Label
    Friend WithEvents lblFamilyIDData As System.Windows.Forms.Label
    Friend WithEvents lblDeliveryDateData As System.Windows.Forms.Label
    Friend WithEvents lblDeliveryDate As System.Windows.Forms.Label
    Friend WithEvents lblAgeData As System.Windows.Forms.Label
    Friend WithEvents lblAge As System.Windows.Forms.Label
    Friend WithEvents lblPhoneData As System.Windows.Forms.Label
    Friend WithEvents lblPhone As System.Windows.Forms.Label
    Friend WithEvents lblAddressData As System.Windows.Forms.Label
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents pnlContact As System.Windows.Forms.Panel
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents _printDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents pdvisit As System.Drawing.Printing.PrintDocument
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider
End Class
