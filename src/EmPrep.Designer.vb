<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmPrep
    Inherits Infrastructure.Layout.BaseClass_Form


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
        Me.components = New System.ComponentModel.Container
        Me.cboLocalAgency = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.lblLocalAgency = New System.Windows.Forms.Label
        Me.grpIDPreparation = New System.Windows.Forms.GroupBox
        Me.txtNumberIDToPrint = New System.Windows.Forms.TextBox
        Me.bsEmPrep = New System.Windows.Forms.BindingSource(Me.components)
        Me.cboIDType = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.lblNumberIDToPrint = New System.Windows.Forms.Label
        Me.lblIDType = New System.Windows.Forms.Label
        Me.btnPrintID = New System.Windows.Forms.Button
        Me.grpManualFI = New System.Windows.Forms.GroupBox
        Me.cboModelFoodPackage = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.lblModelFoodPackage = New System.Windows.Forms.Label
        Me.txtNumberFISets = New System.Windows.Forms.TextBox
        Me.cboParticipantProfile = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.lblNumberFISets = New System.Windows.Forms.Label
        Me.lblParticipantProfile = New System.Windows.Forms.Label
        Me.btnPrintFI = New System.Windows.Forms.Button
        Me.extBase = New TALMEBEX.Infrastructure.Control.WICExtender
        Me._printDocument = New System.Drawing.Printing.PrintDocument
        Me.hpHelp = New System.Windows.Forms.HelpProvider
        Me.grpIDPreparation.SuspendLayout()
        CType(Me.bsEmPrep, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpManualFI.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblmodifiedDate
        '
        Me.extBase.SetRequired(Me.lblmodifiedDate, False)
        Me.lblmodifiedDate.Visible = False
        '
        'lblModifiedUser
        '
        Me.extBase.SetRequired(Me.lblModifiedUser, False)
        Me.lblModifiedUser.Visible = False
        '
        'txtFocus
        '
        Me.extBase.SetCanBeNegative(Me.txtFocus, False)
        Me.extBase.SetIntegerLength(Me.txtFocus, CType(0, Byte))
        Me.extBase.SetValueType(Me.txtFocus, TALMEBEX.Infrastructure.Control.AcceptedType.AlphaNumeric)
        '
        'cboLocalAgency
        '
        Me.cboLocalAgency.AllowNull = False
        Me.cboLocalAgency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocalAgency.FormattingEnabled = True
        Me.cboLocalAgency.Location = New System.Drawing.Point(287, 34)
        Me.cboLocalAgency.MyActiveList = Nothing
        Me.cboLocalAgency.MyList = Nothing
        Me.cboLocalAgency.Name = "cboLocalAgency"
        Me.cboLocalAgency.ReadOnly = False
        Me.cboLocalAgency.Size = New System.Drawing.Size(299, 21)
        Me.cboLocalAgency.TabIndex = 1
        Me.cboLocalAgency.Type = TALMEBEX.Infrastructure.Control.AcceptedType.AlphaNumeric
        '
        'lblLocalAgency
        '
        Me.lblLocalAgency.AutoSize = True
        Me.lblLocalAgency.ForeColor = System.Drawing.Color.Red
        Me.lblLocalAgency.Location = New System.Drawing.Point(176, 34)
        Me.lblLocalAgency.Name = "lblLocalAgency"
        Me.extBase.SetRequired(Me.lblLocalAgency, True)
        Me.lblLocalAgency.Size = New System.Drawing.Size(104, 13)
        Me.lblLocalAgency.TabIndex = 0
        Me.lblLocalAgency.Text = "*Local Agency/Clinic"
        '
        'grpIDPreparation
        '
        Me.grpIDPreparation.Controls.Add(Me.txtNumberIDToPrint)
        Me.grpIDPreparation.Controls.Add(Me.cboIDType)
        Me.grpIDPreparation.Controls.Add(Me.lblNumberIDToPrint)
        Me.grpIDPreparation.Controls.Add(Me.lblIDType)
        Me.grpIDPreparation.Controls.Add(Me.btnPrintID)
        Me.grpIDPreparation.Location = New System.Drawing.Point(12, 95)
        Me.grpIDPreparation.Name = "grpIDPreparation"
        Me.grpIDPreparation.Size = New System.Drawing.Size(766, 98)
        Me.grpIDPreparation.TabIndex = 2
        Me.grpIDPreparation.TabStop = False
        Me.grpIDPreparation.Text = "ID Preparation"
        '
        'txtNumberIDToPrint
        '
        Me.extBase.SetCanBeNegative(Me.txtNumberIDToPrint, False)
        Me.txtNumberIDToPrint.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsEmPrep, "IDCount", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.extBase.SetIntegerLength(Me.txtNumberIDToPrint, CType(0, Byte))
        Me.txtNumberIDToPrint.Location = New System.Drawing.Point(275, 62)
        Me.txtNumberIDToPrint.MaxLength = 3
        Me.txtNumberIDToPrint.Name = "txtNumberIDToPrint"
        Me.txtNumberIDToPrint.Size = New System.Drawing.Size(71, 20)
        Me.txtNumberIDToPrint.TabIndex = 3
        Me.extBase.SetValueType(Me.txtNumberIDToPrint, TALMEBEX.Infrastructure.Control.AcceptedType.Numeric)
        '
        'bsEmPrep
        '
        Me.bsEmPrep.DataMember = "cEmPrepList"
        Me.bsEmPrep.DataSource = GetType(TALMEBEX.EmPrep.Interface.BusinessEntities.cEmPrepList)
        '
        'cboIDType
        '
        Me.cboIDType.AllowNull = False
        Me.cboIDType.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("SelectedValue", Me.bsEmPrep, "IDType", True))
        Me.cboIDType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboIDType.FormattingEnabled = True
        Me.cboIDType.Location = New System.Drawing.Point(275, 31)
        Me.cboIDType.MyActiveList = Nothing
        Me.cboIDType.MyList = Nothing
        Me.cboIDType.Name = "cboIDType"
        Me.cboIDType.ReadOnly = False
        Me.cboIDType.Size = New System.Drawing.Size(141, 21)
        Me.cboIDType.TabIndex = 1
        Me.cboIDType.Type = TALMEBEX.Infrastructure.Control.AcceptedType.AlphaNumeric
        '
        'lblNumberIDToPrint
        '
        Me.lblNumberIDToPrint.Location = New System.Drawing.Point(121, 64)
        Me.lblNumberIDToPrint.Name = "lblNumberIDToPrint"
        Me.extBase.SetRequired(Me.lblNumberIDToPrint, False)
        Me.lblNumberIDToPrint.Size = New System.Drawing.Size(143, 13)
        Me.lblNumberIDToPrint.TabIndex = 2
        Me.lblNumberIDToPrint.Text = "Number of IDs to Print"
        Me.lblNumberIDToPrint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblIDType
        '
        Me.lblIDType.Location = New System.Drawing.Point(190, 33)
        Me.lblIDType.Name = "lblIDType"
        Me.extBase.SetRequired(Me.lblIDType, False)
        Me.lblIDType.Size = New System.Drawing.Size(74, 13)
        Me.lblIDType.TabIndex = 0
        Me.lblIDType.Text = "ID Type"
        Me.lblIDType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnPrintID
        '
        Me.btnPrintID.Location = New System.Drawing.Point(32, 34)
        Me.btnPrintID.Name = "btnPrintID"
        Me.btnPrintID.Size = New System.Drawing.Size(75, 23)
        Me.btnPrintID.TabIndex = 4
        Me.btnPrintID.Text = "Print"
        Me.btnPrintID.UseVisualStyleBackColor = True
        '
        'grpManualFI
        '
        Me.grpManualFI.Controls.Add(Me.cboModelFoodPackage)
        Me.grpManualFI.Controls.Add(Me.lblModelFoodPackage)
        Me.grpManualFI.Controls.Add(Me.txtNumberFISets)
        Me.grpManualFI.Controls.Add(Me.cboParticipantProfile)
        Me.grpManualFI.Controls.Add(Me.lblNumberFISets)
        Me.grpManualFI.Controls.Add(Me.lblParticipantProfile)
        Me.grpManualFI.Controls.Add(Me.btnPrintFI)
        Me.grpManualFI.Location = New System.Drawing.Point(12, 217)
        Me.grpManualFI.Name = "grpManualFI"
        Me.grpManualFI.Size = New System.Drawing.Size(766, 135)
        Me.grpManualFI.TabIndex = 3
        Me.grpManualFI.TabStop = False
        Me.grpManualFI.Text = "Manual FI"
        '
        'cboModelFoodPackage
        '
        Me.cboModelFoodPackage.AllowNull = False
        Me.cboModelFoodPackage.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("SelectedValue", Me.bsEmPrep, "ModelRxId", True))
        Me.cboModelFoodPackage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboModelFoodPackage.FormattingEnabled = True
        Me.cboModelFoodPackage.Location = New System.Drawing.Point(275, 66)
        Me.cboModelFoodPackage.MyActiveList = Nothing
        Me.cboModelFoodPackage.MyList = Nothing
        Me.cboModelFoodPackage.Name = "cboModelFoodPackage"
        Me.cboModelFoodPackage.ReadOnly = False
        Me.cboModelFoodPackage.Size = New System.Drawing.Size(299, 21)
        Me.cboModelFoodPackage.TabIndex = 3
        Me.cboModelFoodPackage.Type = TALMEBEX.Infrastructure.Control.AcceptedType.AlphaNumeric
        '
        'lblModelFoodPackage
        '
        Me.lblModelFoodPackage.Location = New System.Drawing.Point(124, 68)
        Me.lblModelFoodPackage.Name = "lblModelFoodPackage"
        Me.extBase.SetRequired(Me.lblModelFoodPackage, False)
        Me.lblModelFoodPackage.Size = New System.Drawing.Size(140, 13)
        Me.lblModelFoodPackage.TabIndex = 2
        Me.lblModelFoodPackage.Text = "Model Food Package"
        Me.lblModelFoodPackage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNumberFISets
        '
        Me.extBase.SetCanBeNegative(Me.txtNumberFISets, False)
        Me.txtNumberFISets.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsEmPrep, "FICount", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.extBase.SetIntegerLength(Me.txtNumberFISets, CType(0, Byte))
        Me.txtNumberFISets.Location = New System.Drawing.Point(275, 98)
        Me.txtNumberFISets.MaxLength = 3
        Me.txtNumberFISets.Name = "txtNumberFISets"
        Me.txtNumberFISets.Size = New System.Drawing.Size(71, 20)
        Me.txtNumberFISets.TabIndex = 5
        Me.extBase.SetValueType(Me.txtNumberFISets, TALMEBEX.Infrastructure.Control.AcceptedType.Numeric)
        '
        'cboParticipantProfile
        '
        Me.cboParticipantProfile.AllowNull = False
        Me.cboParticipantProfile.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("SelectedValue", Me.bsEmPrep, "PartProCd", True))
        Me.cboParticipantProfile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParticipantProfile.FormattingEnabled = True
        Me.cboParticipantProfile.Location = New System.Drawing.Point(275, 34)
        Me.cboParticipantProfile.MyActiveList = Nothing
        Me.cboParticipantProfile.MyList = Nothing
        Me.cboParticipantProfile.Name = "cboParticipantProfile"
        Me.cboParticipantProfile.ReadOnly = False
        Me.cboParticipantProfile.Size = New System.Drawing.Size(299, 21)
        Me.cboParticipantProfile.TabIndex = 1
        Me.cboParticipantProfile.Type = TALMEBEX.Infrastructure.Control.AcceptedType.AlphaNumeric
        '
        'lblNumberFISets
        '
        Me.lblNumberFISets.Location = New System.Drawing.Point(144, 99)
        Me.lblNumberFISets.Name = "lblNumberFISets"
        Me.extBase.SetRequired(Me.lblNumberFISets, False)
        Me.lblNumberFISets.Size = New System.Drawing.Size(120, 13)
        Me.lblNumberFISets.TabIndex = 4
        Me.lblNumberFISets.Text = "Number of FI Sets"
        Me.lblNumberFISets.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblParticipantProfile
        '
        Me.lblParticipantProfile.Location = New System.Drawing.Point(147, 36)
        Me.lblParticipantProfile.Name = "lblParticipantProfile"
        Me.extBase.SetRequired(Me.lblParticipantProfile, False)
        Me.lblParticipantProfile.Size = New System.Drawing.Size(117, 13)
        Me.lblParticipantProfile.TabIndex = 0
        Me.lblParticipantProfile.Text = "Participant Profile"
        Me.lblParticipantProfile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnPrintFI
        '
        Me.btnPrintFI.Location = New System.Drawing.Point(32, 32)
        Me.btnPrintFI.Name = "btnPrintFI"
        Me.btnPrintFI.Size = New System.Drawing.Size(75, 23)
        Me.btnPrintFI.TabIndex = 6
        Me.btnPrintFI.Text = "Print"
        Me.btnPrintFI.UseVisualStyleBackColor = True
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'EmPrep
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.grpManualFI)
        Me.Controls.Add(Me.grpIDPreparation)
        Me.Controls.Add(Me.lblLocalAgency)
        Me.Controls.Add(Me.cboLocalAgency)
        Me.HeaderText = "Emergency Preparation"
        Me.hpHelp.SetHelpKeyword(Me, "/System_Administration_Panels/Clinic_Services_Panels/Emergency_Preparation_Panel" & _
                ".htm")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "EmPrep"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.Controls.SetChildIndex(Me.txtFocus, 0)
        Me.Controls.SetChildIndex(Me.cboLocalAgency, 0)
        Me.Controls.SetChildIndex(Me.lblLocalAgency, 0)
        Me.Controls.SetChildIndex(Me.grpIDPreparation, 0)
        Me.Controls.SetChildIndex(Me.lblmodifiedDate, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.Controls.SetChildIndex(Me.grpManualFI, 0)
        Me.grpIDPreparation.ResumeLayout(False)
        Me.grpIDPreparation.PerformLayout()
        CType(Me.bsEmPrep, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpManualFI.ResumeLayout(False)
        Me.grpManualFI.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboLocalAgency As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents lblLocalAgency As System.Windows.Forms.Label
    Friend WithEvents grpIDPreparation As System.Windows.Forms.GroupBox
    Friend WithEvents btnPrintID As System.Windows.Forms.Button
    Friend WithEvents grpManualFI As System.Windows.Forms.GroupBox
    Friend WithEvents lblNumberIDToPrint As System.Windows.Forms.Label
    Friend WithEvents lblIDType As System.Windows.Forms.Label
    Friend WithEvents txtNumberIDToPrint As System.Windows.Forms.TextBox
    Friend WithEvents cboIDType As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents txtNumberFISets As System.Windows.Forms.TextBox
    Friend WithEvents cboParticipantProfile As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents lblNumberFISets As System.Windows.Forms.Label
    Friend WithEvents lblParticipantProfile As System.Windows.Forms.Label
    Friend WithEvents btnPrintFI As System.Windows.Forms.Button
    Friend WithEvents cboModelFoodPackage As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents lblModelFoodPackage As System.Windows.Forms.Label
    Friend WithEvents extBase As TALMEBEX.Infrastructure.Control.WICExtender
    Friend WithEvents bsEmPrep As System.Windows.Forms.BindingSource
    Friend WithEvents _printDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider

End Class
