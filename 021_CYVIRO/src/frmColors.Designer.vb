<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmColors
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblPalette40 As Label
    Friend WithEvents lblPalette35 As Label
    Friend WithEvents lblPalette36 As Label
    Friend WithEvents lblPalette37 As Label
    Friend WithEvents lblPalette38 As Label
    Friend WithEvents lblPalette34 As Label
    Friend WithEvents lblPalette39 As Label
    Friend WithEvents lblPalette32 As Label
    Friend WithEvents lblPalette27 As Label
    Friend WithEvents lblPalette28 As Label
    Friend WithEvents lblPalette29 As Label
    Friend WithEvents lblPalette30 As Label
    Friend WithEvents lblPalette26 As Label
    Friend WithEvents lblPalette31 As Label
    Friend WithEvents lblPalette24 As Label
    Friend WithEvents lblPalette19 As Label
    Friend WithEvents lblPalette20 As Label
    Friend WithEvents lblPalette21 As Label
    Friend WithEvents lblPalette22 As Label
    Friend WithEvents lblPalette18 As Label
    Friend WithEvents lblPalette23 As Label
    Friend WithEvents lblPalette16 As Label
    Friend WithEvents lblPalette11 As Label
    Friend WithEvents lblPalette12 As Label
    Friend WithEvents lblPalette13 As Label
    Friend WithEvents lblPalette14 As Label
    Friend WithEvents lblPalette10 As Label
    Friend WithEvents lblPalette15 As Label
    Friend WithEvents lblPalette33 As Label
    Friend WithEvents lblPalette25 As Label
    Friend WithEvents lblPalette17 As Label
    Friend WithEvents lblPalette9 As Label
    Friend WithEvents lblPalette8 As Label
    Friend WithEvents lblPalette3 As Label
    Friend WithEvents lblPalette1 As Label
    Friend WithEvents lblPalette4 As Label
    Friend WithEvents lblPalette5 As Label
    Friend WithEvents lblPalette6 As Label
    Friend WithEvents lblPalette2 As Label
    Friend WithEvents lblPalette7 As Label
    Friend WithEvents lblPalette48 As Label
    Friend WithEvents lblPalette43 As Label
    Friend WithEvents lblPalette44 As Label
    Friend WithEvents lblPalette45 As Label
    Friend WithEvents lblPalette46 As Label
    Friend WithEvents lblPalette42 As Label
    Friend WithEvents lblPalette47 As Label
    Friend WithEvents lblPalette41 As Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'You can modify it using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmColors))
        Me.lblPalette40 = New System.Windows.Forms.Label()
        Me.lblPalette35 = New System.Windows.Forms.Label()
        Me.lblPalette36 = New System.Windows.Forms.Label()
        Me.lblPalette37 = New System.Windows.Forms.Label()
        Me.lblPalette38 = New System.Windows.Forms.Label()
        Me.lblPalette34 = New System.Windows.Forms.Label()
        Me.lblPalette39 = New System.Windows.Forms.Label()
        Me.lblPalette32 = New System.Windows.Forms.Label()
        Me.lblPalette27 = New System.Windows.Forms.Label()
        Me.lblPalette28 = New System.Windows.Forms.Label()
        Me.lblPalette29 = New System.Windows.Forms.Label()
        Me.lblPalette30 = New System.Windows.Forms.Label()
        Me.lblPalette26 = New System.Windows.Forms.Label()
        Me.lblPalette31 = New System.Windows.Forms.Label()
        Me.lblPalette24 = New System.Windows.Forms.Label()
        Me.lblPalette19 = New System.Windows.Forms.Label()
        Me.lblPalette20 = New System.Windows.Forms.Label()
        Me.lblPalette21 = New System.Windows.Forms.Label()
        Me.lblPalette22 = New System.Windows.Forms.Label()
        Me.lblPalette18 = New System.Windows.Forms.Label()
        Me.lblPalette23 = New System.Windows.Forms.Label()
        Me.lblPalette16 = New System.Windows.Forms.Label()
        Me.lblPalette11 = New System.Windows.Forms.Label()
        Me.lblPalette12 = New System.Windows.Forms.Label()
        Me.lblPalette13 = New System.Windows.Forms.Label()
        Me.lblPalette14 = New System.Windows.Forms.Label()
        Me.lblPalette10 = New System.Windows.Forms.Label()
        Me.lblPalette15 = New System.Windows.Forms.Label()
        Me.lblPalette33 = New System.Windows.Forms.Label()
        Me.lblPalette25 = New System.Windows.Forms.Label()
        Me.lblPalette17 = New System.Windows.Forms.Label()
        Me.lblPalette9 = New System.Windows.Forms.Label()
        Me.lblPalette8 = New System.Windows.Forms.Label()
        Me.lblPalette3 = New System.Windows.Forms.Label()
        Me.lblPalette1 = New System.Windows.Forms.Label()
        Me.lblPalette4 = New System.Windows.Forms.Label()
        Me.lblPalette5 = New System.Windows.Forms.Label()
        Me.lblPalette6 = New System.Windows.Forms.Label()
        Me.lblPalette2 = New System.Windows.Forms.Label()
        Me.lblPalette7 = New System.Windows.Forms.Label()
        Me.lblPalette48 = New System.Windows.Forms.Label()
        Me.lblPalette43 = New System.Windows.Forms.Label()
        Me.lblPalette44 = New System.Windows.Forms.Label()
        Me.lblPalette45 = New System.Windows.Forms.Label()
        Me.lblPalette46 = New System.Windows.Forms.Label()
        Me.lblPalette42 = New System.Windows.Forms.Label()
        Me.lblPalette47 = New System.Windows.Forms.Label()
        Me.lblPalette41 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblPalette40
        '
        Me.lblPalette40.BackColor = System.Drawing.Color.White
        Me.lblPalette40.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette40, "lblPalette40")
        Me.lblPalette40.Name = "lblPalette40"
        Me.lblPalette40.Tag = "2"
        '
        'lblPalette35
        '
        Me.lblPalette35.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.lblPalette35.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette35, "lblPalette35")
        Me.lblPalette35.Name = "lblPalette35"
        Me.lblPalette35.Tag = "36"
        '
        'lblPalette36
        '
        Me.lblPalette36.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.lblPalette36.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette36, "lblPalette36")
        Me.lblPalette36.Name = "lblPalette36"
        Me.lblPalette36.Tag = "35"
        '
        'lblPalette37
        '
        Me.lblPalette37.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPalette37.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette37, "lblPalette37")
        Me.lblPalette37.Name = "lblPalette37"
        Me.lblPalette37.Tag = "34"
        '
        'lblPalette38
        '
        Me.lblPalette38.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPalette38.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette38, "lblPalette38")
        Me.lblPalette38.Name = "lblPalette38"
        Me.lblPalette38.Tag = "37"
        '
        'lblPalette34
        '
        Me.lblPalette34.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.lblPalette34.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette34, "lblPalette34")
        Me.lblPalette34.Name = "lblPalette34"
        Me.lblPalette34.Tag = "40"
        '
        'lblPalette39
        '
        Me.lblPalette39.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPalette39.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette39, "lblPalette39")
        Me.lblPalette39.Name = "lblPalette39"
        Me.lblPalette39.Tag = "39"
        '
        'lblPalette32
        '
        Me.lblPalette32.BackColor = System.Drawing.Color.Silver
        Me.lblPalette32.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette32, "lblPalette32")
        Me.lblPalette32.Name = "lblPalette32"
        Me.lblPalette32.Tag = "15"
        '
        'lblPalette27
        '
        Me.lblPalette27.BackColor = System.Drawing.Color.Yellow
        Me.lblPalette27.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette27, "lblPalette27")
        Me.lblPalette27.Name = "lblPalette27"
        Me.lblPalette27.Tag = "6"
        '
        'lblPalette28
        '
        Me.lblPalette28.BackColor = System.Drawing.Color.Lime
        Me.lblPalette28.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette28, "lblPalette28")
        Me.lblPalette28.Name = "lblPalette28"
        Me.lblPalette28.Tag = "4"
        '
        'lblPalette29
        '
        Me.lblPalette29.BackColor = System.Drawing.Color.Cyan
        Me.lblPalette29.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette29, "lblPalette29")
        Me.lblPalette29.Name = "lblPalette29"
        Me.lblPalette29.Tag = "8"
        '
        'lblPalette30
        '
        Me.lblPalette30.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPalette30.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette30, "lblPalette30")
        Me.lblPalette30.Name = "lblPalette30"
        Me.lblPalette30.Tag = "33"
        '
        'lblPalette26
        '
        Me.lblPalette26.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPalette26.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette26, "lblPalette26")
        Me.lblPalette26.Name = "lblPalette26"
        Me.lblPalette26.Tag = "44"
        '
        'lblPalette31
        '
        Me.lblPalette31.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblPalette31.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette31, "lblPalette31")
        Me.lblPalette31.Name = "lblPalette31"
        Me.lblPalette31.Tag = "54"
        '
        'lblPalette24
        '
        Me.lblPalette24.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblPalette24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette24, "lblPalette24")
        Me.lblPalette24.Name = "lblPalette24"
        Me.lblPalette24.Tag = "48"
        '
        'lblPalette19
        '
        Me.lblPalette19.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPalette19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette19, "lblPalette19")
        Me.lblPalette19.Name = "lblPalette19"
        Me.lblPalette19.Tag = "43"
        '
        'lblPalette20
        '
        Me.lblPalette20.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblPalette20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette20, "lblPalette20")
        Me.lblPalette20.Name = "lblPalette20"
        Me.lblPalette20.Tag = "50"
        '
        'lblPalette21
        '
        Me.lblPalette21.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.lblPalette21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette21, "lblPalette21")
        Me.lblPalette21.Name = "lblPalette21"
        Me.lblPalette21.Tag = "42"
        '
        'lblPalette22
        '
        Me.lblPalette22.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPalette22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette22, "lblPalette22")
        Me.lblPalette22.Name = "lblPalette22"
        Me.lblPalette22.Tag = "41"
        '
        'lblPalette18
        '
        Me.lblPalette18.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPalette18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette18, "lblPalette18")
        Me.lblPalette18.Name = "lblPalette18"
        Me.lblPalette18.Tag = "45"
        '
        'lblPalette23
        '
        Me.lblPalette23.BackColor = System.Drawing.Color.Purple
        Me.lblPalette23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette23, "lblPalette23")
        Me.lblPalette23.Name = "lblPalette23"
        Me.lblPalette23.Tag = "13"
        '
        'lblPalette16
        '
        Me.lblPalette16.BackColor = System.Drawing.Color.Gray
        Me.lblPalette16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette16, "lblPalette16")
        Me.lblPalette16.Name = "lblPalette16"
        Me.lblPalette16.Tag = "16"
        '
        'lblPalette11
        '
        Me.lblPalette11.BackColor = System.Drawing.Color.Olive
        Me.lblPalette11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette11, "lblPalette11")
        Me.lblPalette11.Name = "lblPalette11"
        Me.lblPalette11.Tag = "12"
        '
        'lblPalette12
        '
        Me.lblPalette12.BackColor = System.Drawing.Color.Green
        Me.lblPalette12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette12, "lblPalette12")
        Me.lblPalette12.Name = "lblPalette12"
        Me.lblPalette12.Tag = "10"
        '
        'lblPalette13
        '
        Me.lblPalette13.BackColor = System.Drawing.Color.Teal
        Me.lblPalette13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette13, "lblPalette13")
        Me.lblPalette13.Name = "lblPalette13"
        Me.lblPalette13.Tag = "14"
        '
        'lblPalette14
        '
        Me.lblPalette14.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblPalette14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette14, "lblPalette14")
        Me.lblPalette14.Name = "lblPalette14"
        Me.lblPalette14.Tag = "32"
        '
        'lblPalette10
        '
        Me.lblPalette10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPalette10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette10, "lblPalette10")
        Me.lblPalette10.Name = "lblPalette10"
        Me.lblPalette10.Tag = "46"
        '
        'lblPalette15
        '
        Me.lblPalette15.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.lblPalette15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette15, "lblPalette15")
        Me.lblPalette15.Name = "lblPalette15"
        Me.lblPalette15.Tag = "47"
        '
        'lblPalette33
        '
        Me.lblPalette33.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.lblPalette33.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette33, "lblPalette33")
        Me.lblPalette33.Name = "lblPalette33"
        Me.lblPalette33.Tag = "38"
        '
        'lblPalette25
        '
        Me.lblPalette25.BackColor = System.Drawing.Color.Fuchsia
        Me.lblPalette25.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette25, "lblPalette25")
        Me.lblPalette25.Name = "lblPalette25"
        Me.lblPalette25.Tag = "7"
        '
        'lblPalette17
        '
        Me.lblPalette17.BackColor = System.Drawing.Color.Red
        Me.lblPalette17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette17, "lblPalette17")
        Me.lblPalette17.Name = "lblPalette17"
        Me.lblPalette17.Tag = "3"
        '
        'lblPalette9
        '
        Me.lblPalette9.BackColor = System.Drawing.Color.Maroon
        Me.lblPalette9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette9, "lblPalette9")
        Me.lblPalette9.Name = "lblPalette9"
        Me.lblPalette9.Tag = "9"
        '
        'lblPalette8
        '
        Me.lblPalette8.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.lblPalette8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette8, "lblPalette8")
        Me.lblPalette8.Name = "lblPalette8"
        Me.lblPalette8.Tag = "56"
        '
        'lblPalette3
        '
        Me.lblPalette3.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPalette3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette3, "lblPalette3")
        Me.lblPalette3.Name = "lblPalette3"
        Me.lblPalette3.Tag = "52"
        '
        'lblPalette1
        '
        Me.lblPalette1.BackColor = System.Drawing.Color.Black
        Me.lblPalette1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette1, "lblPalette1")
        Me.lblPalette1.Name = "lblPalette1"
        Me.lblPalette1.Tag = "1"
        '
        'lblPalette4
        '
        Me.lblPalette4.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPalette4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette4, "lblPalette4")
        Me.lblPalette4.Name = "lblPalette4"
        Me.lblPalette4.Tag = "51"
        '
        'lblPalette5
        '
        Me.lblPalette5.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblPalette5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette5, "lblPalette5")
        Me.lblPalette5.Name = "lblPalette5"
        Me.lblPalette5.Tag = "49"
        '
        'lblPalette6
        '
        Me.lblPalette6.BackColor = System.Drawing.Color.Navy
        Me.lblPalette6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette6, "lblPalette6")
        Me.lblPalette6.Name = "lblPalette6"
        Me.lblPalette6.Tag = "11"
        '
        'lblPalette2
        '
        Me.lblPalette2.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPalette2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette2, "lblPalette2")
        Me.lblPalette2.Name = "lblPalette2"
        Me.lblPalette2.Tag = "53"
        '
        'lblPalette7
        '
        Me.lblPalette7.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.lblPalette7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette7, "lblPalette7")
        Me.lblPalette7.Name = "lblPalette7"
        Me.lblPalette7.Tag = "55"
        '
        'lblPalette48
        '
        Me.lblPalette48.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPalette48.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette48, "lblPalette48")
        Me.lblPalette48.Name = "lblPalette48"
        Me.lblPalette48.Tag = "24"
        '
        'lblPalette43
        '
        Me.lblPalette43.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.lblPalette43.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette43, "lblPalette43")
        Me.lblPalette43.Name = "lblPalette43"
        Me.lblPalette43.Tag = "19"
        '
        'lblPalette44
        '
        Me.lblPalette44.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPalette44.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette44, "lblPalette44")
        Me.lblPalette44.Name = "lblPalette44"
        Me.lblPalette44.Tag = "20"
        '
        'lblPalette45
        '
        Me.lblPalette45.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblPalette45.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette45, "lblPalette45")
        Me.lblPalette45.Name = "lblPalette45"
        Me.lblPalette45.Tag = "21"
        '
        'lblPalette46
        '
        Me.lblPalette46.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblPalette46.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette46, "lblPalette46")
        Me.lblPalette46.Name = "lblPalette46"
        Me.lblPalette46.Tag = "22"
        '
        'lblPalette42
        '
        Me.lblPalette42.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lblPalette42.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette42, "lblPalette42")
        Me.lblPalette42.Name = "lblPalette42"
        Me.lblPalette42.Tag = "18"
        '
        'lblPalette47
        '
        Me.lblPalette47.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.lblPalette47.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette47, "lblPalette47")
        Me.lblPalette47.Name = "lblPalette47"
        Me.lblPalette47.Tag = "23"
        '
        'lblPalette41
        '
        Me.lblPalette41.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPalette41.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblPalette41, "lblPalette41")
        Me.lblPalette41.Name = "lblPalette41"
        Me.lblPalette41.Tag = "17"
        '
        'frmColors
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.lblPalette48)
        Me.Controls.Add(Me.lblPalette43)
        Me.Controls.Add(Me.lblPalette44)
        Me.Controls.Add(Me.lblPalette45)
        Me.Controls.Add(Me.lblPalette46)
        Me.Controls.Add(Me.lblPalette42)
        Me.Controls.Add(Me.lblPalette47)
        Me.Controls.Add(Me.lblPalette41)
        Me.Controls.Add(Me.lblPalette40)
        Me.Controls.Add(Me.lblPalette35)
        Me.Controls.Add(Me.lblPalette36)
        Me.Controls.Add(Me.lblPalette37)
        Me.Controls.Add(Me.lblPalette38)
        Me.Controls.Add(Me.lblPalette34)
        Me.Controls.Add(Me.lblPalette39)
        Me.Controls.Add(Me.lblPalette32)
        Me.Controls.Add(Me.lblPalette27)
        Me.Controls.Add(Me.lblPalette28)
        Me.Controls.Add(Me.lblPalette29)
        Me.Controls.Add(Me.lblPalette30)
        Me.Controls.Add(Me.lblPalette26)
        Me.Controls.Add(Me.lblPalette31)
        Me.Controls.Add(Me.lblPalette24)
        Me.Controls.Add(Me.lblPalette19)
        Me.Controls.Add(Me.lblPalette20)
        Me.Controls.Add(Me.lblPalette21)
        Me.Controls.Add(Me.lblPalette22)
        Me.Controls.Add(Me.lblPalette18)
        Me.Controls.Add(Me.lblPalette23)
        Me.Controls.Add(Me.lblPalette16)
        Me.Controls.Add(Me.lblPalette11)
        Me.Controls.Add(Me.lblPalette12)
        Me.Controls.Add(Me.lblPalette13)
        Me.Controls.Add(Me.lblPalette14)
        Me.Controls.Add(Me.lblPalette10)
        Me.Controls.Add(Me.lblPalette15)
        Me.Controls.Add(Me.lblPalette33)
        Me.Controls.Add(Me.lblPalette25)
        Me.Controls.Add(Me.lblPalette17)
        Me.Controls.Add(Me.lblPalette9)
        Me.Controls.Add(Me.lblPalette8)
        Me.Controls.Add(Me.lblPalette3)
        Me.Controls.Add(Me.lblPalette1)
        Me.Controls.Add(Me.lblPalette4)
        Me.Controls.Add(Me.lblPalette5)
        Me.Controls.Add(Me.lblPalette6)
        Me.Controls.Add(Me.lblPalette2)
        Me.Controls.Add(Me.lblPalette7)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColors"
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
