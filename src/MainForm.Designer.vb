<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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

    'NOTA: la procedura che segue è richiesta dalla Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.MainTableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.DgvLib = New System.Windows.Forms.DataGridView()
        Me.Nome = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Titolo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cartella = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Descrizione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Risorsa_Disponibile = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Gia_Installata = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Cartella_Esiste = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Action = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ButtonEsc = New System.Windows.Forms.Button()
        Me.ChildTableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelTipoSelezioneRoot = New System.Windows.Forms.Label()
        Me.LabelRootSelezionata = New System.Windows.Forms.Label()
        Me.ButtonSelezioneRoot = New System.Windows.Forms.Button()
        Me.ButtonConferma = New System.Windows.Forms.Button()
        Me.LabelInsTallResumeLog = New System.Windows.Forms.Label()
        Me.MainTableLayoutPanel1.SuspendLayout()
        CType(Me.DgvLib, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChildTableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainTableLayoutPanel1
        '
        Me.MainTableLayoutPanel1.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.MainTableLayoutPanel1, "MainTableLayoutPanel1")
        Me.MainTableLayoutPanel1.Controls.Add(Me.DgvLib, 0, 1)
        Me.MainTableLayoutPanel1.Controls.Add(Me.ButtonEsc, 0, 3)
        Me.MainTableLayoutPanel1.Controls.Add(Me.ChildTableLayoutPanel1, 0, 2)
        Me.MainTableLayoutPanel1.Controls.Add(Me.LabelInsTallResumeLog, 0, 0)
        Me.MainTableLayoutPanel1.Name = "MainTableLayoutPanel1"
        '
        'DgvLib
        '
        Me.DgvLib.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DgvLib.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.DgvLib.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Tahoma", 8.25!)
        DataGridViewCellStyle16.ForeColor = System.Drawing.Color.RoyalBlue
        DataGridViewCellStyle16.Padding = New System.Windows.Forms.Padding(5)
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.Color.RoyalBlue
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DgvLib.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.DgvLib.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvLib.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Nome, Me.Titolo, Me.Cartella, Me.Descrizione, Me.Risorsa_Disponibile, Me.Gia_Installata, Me.Cartella_Esiste, Me.Action})
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Tahoma", 8.25!)
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.ActiveCaptionText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DgvLib.DefaultCellStyle = DataGridViewCellStyle17
        resources.ApplyResources(Me.DgvLib, "DgvLib")
        Me.DgvLib.MultiSelect = False
        Me.DgvLib.Name = "DgvLib"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Tahoma", 8.25!)
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DgvLib.RowHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.DgvLib.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        '
        'Nome
        '
        Me.Nome.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Nome.DataPropertyName = "Nome"
        resources.ApplyResources(Me.Nome, "Nome")
        Me.Nome.Name = "Nome"
        Me.Nome.ReadOnly = True
        Me.Nome.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Titolo
        '
        Me.Titolo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Titolo.DataPropertyName = "Titolo"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Titolo.DefaultCellStyle = DataGridViewCellStyle19
        resources.ApplyResources(Me.Titolo, "Titolo")
        Me.Titolo.Name = "Titolo"
        Me.Titolo.ReadOnly = True
        Me.Titolo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Cartella
        '
        Me.Cartella.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Cartella.DataPropertyName = "Cartella"
        resources.ApplyResources(Me.Cartella, "Cartella")
        Me.Cartella.Name = "Cartella"
        Me.Cartella.ReadOnly = True
        Me.Cartella.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Descrizione
        '
        Me.Descrizione.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Descrizione.DataPropertyName = "Descrizione"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Descrizione.DefaultCellStyle = DataGridViewCellStyle20
        resources.ApplyResources(Me.Descrizione, "Descrizione")
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.ReadOnly = True
        Me.Descrizione.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Risorsa_Disponibile
        '
        Me.Risorsa_Disponibile.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Risorsa_Disponibile.DataPropertyName = "Risorsa_Disponibile"
        resources.ApplyResources(Me.Risorsa_Disponibile, "Risorsa_Disponibile")
        Me.Risorsa_Disponibile.Name = "Risorsa_Disponibile"
        Me.Risorsa_Disponibile.ReadOnly = True
        Me.Risorsa_Disponibile.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'Gia_Installata
        '
        Me.Gia_Installata.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Gia_Installata.DataPropertyName = "Gia_Installata"
        resources.ApplyResources(Me.Gia_Installata, "Gia_Installata")
        Me.Gia_Installata.Name = "Gia_Installata"
        Me.Gia_Installata.ReadOnly = True
        '
        'Cartella_Esiste
        '
        Me.Cartella_Esiste.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Cartella_Esiste.DataPropertyName = "Cartella_Esiste"
        resources.ApplyResources(Me.Cartella_Esiste, "Cartella_Esiste")
        Me.Cartella_Esiste.Name = "Cartella_Esiste"
        Me.Cartella_Esiste.ReadOnly = True
        '
        'Action
        '
        Me.Action.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.Color.Black
        Me.Action.DefaultCellStyle = DataGridViewCellStyle21
        resources.ApplyResources(Me.Action, "Action")
        Me.Action.Name = "Action"
        Me.Action.ReadOnly = True
        Me.Action.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Action.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ButtonEsc
        '
        resources.ApplyResources(Me.ButtonEsc, "ButtonEsc")
        Me.ButtonEsc.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonEsc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonEsc.Name = "ButtonEsc"
        Me.ButtonEsc.UseVisualStyleBackColor = False
        '
        'ChildTableLayoutPanel1
        '
        Me.ChildTableLayoutPanel1.BackColor = System.Drawing.SystemColors.ControlDark
        resources.ApplyResources(Me.ChildTableLayoutPanel1, "ChildTableLayoutPanel1")
        Me.ChildTableLayoutPanel1.Controls.Add(Me.LabelTipoSelezioneRoot, 0, 0)
        Me.ChildTableLayoutPanel1.Controls.Add(Me.LabelRootSelezionata, 0, 1)
        Me.ChildTableLayoutPanel1.Controls.Add(Me.ButtonSelezioneRoot, 1, 0)
        Me.ChildTableLayoutPanel1.Controls.Add(Me.ButtonConferma, 2, 0)
        Me.ChildTableLayoutPanel1.Name = "ChildTableLayoutPanel1"
        '
        'LabelTipoSelezioneRoot
        '
        Me.LabelTipoSelezioneRoot.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.LabelTipoSelezioneRoot, "LabelTipoSelezioneRoot")
        Me.LabelTipoSelezioneRoot.Name = "LabelTipoSelezioneRoot"
        '
        'LabelRootSelezionata
        '
        Me.LabelRootSelezionata.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.LabelRootSelezionata, "LabelRootSelezionata")
        Me.LabelRootSelezionata.Name = "LabelRootSelezionata"
        '
        'ButtonSelezioneRoot
        '
        Me.ButtonSelezioneRoot.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.ButtonSelezioneRoot, "ButtonSelezioneRoot")
        Me.ButtonSelezioneRoot.Name = "ButtonSelezioneRoot"
        Me.ChildTableLayoutPanel1.SetRowSpan(Me.ButtonSelezioneRoot, 2)
        Me.ButtonSelezioneRoot.UseVisualStyleBackColor = True
        '
        'ButtonConferma
        '
        Me.ButtonConferma.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.ButtonConferma, "ButtonConferma")
        Me.ButtonConferma.Name = "ButtonConferma"
        Me.ChildTableLayoutPanel1.SetRowSpan(Me.ButtonConferma, 2)
        Me.ButtonConferma.UseVisualStyleBackColor = True
        '
        'LabelInsTallResumeLog
        '
        resources.ApplyResources(Me.LabelInsTallResumeLog, "LabelInsTallResumeLog")
        Me.LabelInsTallResumeLog.BackColor = System.Drawing.Color.BlanchedAlmond
        Me.LabelInsTallResumeLog.ForeColor = System.Drawing.Color.RoyalBlue
        Me.LabelInsTallResumeLog.Name = "LabelInsTallResumeLog"
        '
        'MainForm
        '
        Me.AcceptButton = Me.ButtonConferma
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainTableLayoutPanel1)
        Me.Name = "MainForm"
        Me.TopMost = True
        Me.MainTableLayoutPanel1.ResumeLayout(False)
        Me.MainTableLayoutPanel1.PerformLayout()
        CType(Me.DgvLib, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChildTableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainTableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ButtonEsc As Button
    Friend WithEvents DgvLib As DataGridView
    Friend WithEvents ChildTableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents LabelTipoSelezioneRoot As Label
    Friend WithEvents LabelRootSelezionata As Label
    Friend WithEvents ButtonSelezioneRoot As Button
    Friend WithEvents ButtonConferma As Button
    Friend WithEvents LabelInsTallResumeLog As Label
    Friend WithEvents Nome As DataGridViewTextBoxColumn
    Friend WithEvents Titolo As DataGridViewTextBoxColumn
    Friend WithEvents Cartella As DataGridViewTextBoxColumn
    Friend WithEvents Descrizione As DataGridViewTextBoxColumn
    Friend WithEvents Risorsa_Disponibile As DataGridViewCheckBoxColumn
    Friend WithEvents Gia_Installata As DataGridViewCheckBoxColumn
    Friend WithEvents Cartella_Esiste As DataGridViewCheckBoxColumn
    Friend WithEvents Action As DataGridViewTextBoxColumn
End Class
