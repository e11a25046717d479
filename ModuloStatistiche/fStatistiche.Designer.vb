<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fStatistiche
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fStatistiche))
        Me.gbVal = New System.Windows.Forms.GroupBox()
        Me.lVarVal = New System.Windows.Forms.Label()
        Me.lVar = New System.Windows.Forms.Label()
        Me.lDevVal = New System.Windows.Forms.Label()
        Me.lDev = New System.Windows.Forms.Label()
        Me.lCampVal = New System.Windows.Forms.Label()
        Me.lCamp = New System.Windows.Forms.Label()
        Me.lMediaVal = New System.Windows.Forms.Label()
        Me.lMaxVal = New System.Windows.Forms.Label()
        Me.lMinVal = New System.Windows.Forms.Label()
        Me.lMedia = New System.Windows.Forms.Label()
        Me.lMax = New System.Windows.Forms.Label()
        Me.lMin = New System.Windows.Forms.Label()
        Me.gbDistr = New System.Windows.Forms.GroupBox()
        Me.MyIstCtl = New Istogramma.IstCtl()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbCalcola = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cbIngressi = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbEsporta = New System.Windows.Forms.ToolStripButton()
        Me.cbExp = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.bStampa = New System.Windows.Forms.ToolStripButton()
        Me.bAnteprima = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbTempo = New System.Windows.Forms.ToolStripButton()
        Me.tsbParDistr = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.bArchivio = New System.Windows.Forms.ToolStripButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tslIngresso = New System.Windows.Forms.ToolStripLabel()
        Me.gbVal.SuspendLayout()
        Me.gbDistr.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbVal
        '
        Me.gbVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbVal.Controls.Add(Me.TableLayoutPanel1)
        Me.gbVal.Location = New System.Drawing.Point(13, 28)
        Me.gbVal.Name = "gbVal"
        Me.gbVal.Size = New System.Drawing.Size(776, 79)
        Me.gbVal.TabIndex = 1
        Me.gbVal.TabStop = False
        Me.gbVal.Text = "Valori Statistici"
        '
        'lVarVal
        '
        Me.lVarVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lVarVal.AutoSize = True
        Me.lVarVal.Location = New System.Drawing.Point(633, 34)
        Me.lVarVal.Name = "lVarVal"
        Me.lVarVal.Size = New System.Drawing.Size(125, 13)
        Me.lVarVal.TabIndex = 11
        Me.lVarVal.Text = "Label2"
        '
        'lVar
        '
        Me.lVar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lVar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lVar.Location = New System.Drawing.Point(507, 29)
        Me.lVar.Name = "lVar"
        Me.lVar.Size = New System.Drawing.Size(120, 23)
        Me.lVar.TabIndex = 10
        Me.lVar.Text = "Varianza:"
        Me.lVar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lDevVal
        '
        Me.lDevVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lDevVal.AutoSize = True
        Me.lDevVal.Location = New System.Drawing.Point(633, 7)
        Me.lDevVal.Name = "lDevVal"
        Me.lDevVal.Size = New System.Drawing.Size(125, 13)
        Me.lDevVal.TabIndex = 9
        Me.lDevVal.Text = "Label2"
        '
        'lDev
        '
        Me.lDev.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lDev.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lDev.Location = New System.Drawing.Point(507, 2)
        Me.lDev.Name = "lDev"
        Me.lDev.Size = New System.Drawing.Size(120, 23)
        Me.lDev.TabIndex = 8
        Me.lDev.Text = "Dev. Std.:"
        Me.lDev.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lCampVal
        '
        Me.lCampVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lCampVal.AutoSize = True
        Me.lCampVal.Location = New System.Drawing.Point(129, 7)
        Me.lCampVal.Name = "lCampVal"
        Me.lCampVal.Size = New System.Drawing.Size(120, 13)
        Me.lCampVal.TabIndex = 7
        Me.lCampVal.Text = "Label2"
        '
        'lCamp
        '
        Me.lCamp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lCamp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lCamp.Location = New System.Drawing.Point(3, 2)
        Me.lCamp.Name = "lCamp"
        Me.lCamp.Size = New System.Drawing.Size(120, 23)
        Me.lCamp.TabIndex = 6
        Me.lCamp.Text = "N° Campioni:"
        Me.lCamp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lMediaVal
        '
        Me.lMediaVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lMediaVal.AutoSize = True
        Me.lMediaVal.Location = New System.Drawing.Point(129, 34)
        Me.lMediaVal.Name = "lMediaVal"
        Me.lMediaVal.Size = New System.Drawing.Size(120, 13)
        Me.lMediaVal.TabIndex = 5
        Me.lMediaVal.Text = "Label6"
        '
        'lMaxVal
        '
        Me.lMaxVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lMaxVal.AutoSize = True
        Me.lMaxVal.Location = New System.Drawing.Point(381, 34)
        Me.lMaxVal.Name = "lMaxVal"
        Me.lMaxVal.Size = New System.Drawing.Size(120, 13)
        Me.lMaxVal.TabIndex = 4
        Me.lMaxVal.Text = "Label5"
        '
        'lMinVal
        '
        Me.lMinVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lMinVal.AutoSize = True
        Me.lMinVal.Location = New System.Drawing.Point(381, 7)
        Me.lMinVal.Name = "lMinVal"
        Me.lMinVal.Size = New System.Drawing.Size(120, 13)
        Me.lMinVal.TabIndex = 3
        Me.lMinVal.Text = "Label4"
        '
        'lMedia
        '
        Me.lMedia.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lMedia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lMedia.Location = New System.Drawing.Point(3, 29)
        Me.lMedia.Name = "lMedia"
        Me.lMedia.Size = New System.Drawing.Size(120, 23)
        Me.lMedia.TabIndex = 2
        Me.lMedia.Text = "Media:"
        Me.lMedia.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lMax
        '
        Me.lMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lMax.Location = New System.Drawing.Point(255, 29)
        Me.lMax.Name = "lMax"
        Me.lMax.Size = New System.Drawing.Size(120, 23)
        Me.lMax.TabIndex = 1
        Me.lMax.Text = "Massimo:"
        Me.lMax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lMin
        '
        Me.lMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lMin.Location = New System.Drawing.Point(255, 2)
        Me.lMin.Name = "lMin"
        Me.lMin.Size = New System.Drawing.Size(120, 23)
        Me.lMin.TabIndex = 0
        Me.lMin.Text = "Minimo:"
        Me.lMin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gbDistr
        '
        Me.gbDistr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbDistr.Controls.Add(Me.MyIstCtl)
        Me.gbDistr.Location = New System.Drawing.Point(13, 113)
        Me.gbDistr.Name = "gbDistr"
        Me.gbDistr.Size = New System.Drawing.Size(776, 304)
        Me.gbDistr.TabIndex = 2
        Me.gbDistr.TabStop = False
        Me.gbDistr.Text = "Funzione di Distribuzione"
        '
        'MyIstCtl
        '
        Me.MyIstCtl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MyIstCtl.BackColor = System.Drawing.Color.White
        Me.MyIstCtl.BarList = CType(resources.GetObject("MyIstCtl.BarList"), System.Collections.Generic.List(Of Istogramma.cIstoElement))
        Me.MyIstCtl.Location = New System.Drawing.Point(7, 19)
        Me.MyIstCtl.MaxValue = 0.0!
        Me.MyIstCtl.MinimumSize = New System.Drawing.Size(1, 1)
        Me.MyIstCtl.Name = "MyIstCtl"
        Me.MyIstCtl.Size = New System.Drawing.Size(761, 279)
        Me.MyIstCtl.TabIndex = 0
        Me.MyIstCtl.Title1 = Nothing
        Me.MyIstCtl.Title2 = Nothing
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCalcola, Me.ToolStripSeparator1, Me.tslIngresso, Me.cbIngressi, Me.ToolStripSeparator2, Me.tsbEsporta, Me.cbExp, Me.ToolStripSeparator3, Me.bStampa, Me.bAnteprima, Me.ToolStripSeparator4, Me.tsbTempo, Me.tsbParDistr, Me.ToolStripSeparator5, Me.bArchivio})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(801, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbCalcola
        '
        Me.tsbCalcola.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCalcola.Image = My.Resources.Resources.FormulaEvaluatorHS
        Me.tsbCalcola.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCalcola.Name = "tsbCalcola"
        Me.tsbCalcola.Size = New System.Drawing.Size(23, 22)
        Me.tsbCalcola.Text = "ToolStripButton1"
        Me.tsbCalcola.ToolTipText = "Calcola Statistiche"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'cbIngressi
        '
        Me.cbIngressi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIngressi.Name = "cbIngressi"
        Me.cbIngressi.Size = New System.Drawing.Size(150, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbEsporta
        '
        Me.tsbEsporta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbEsporta.Image = My.Resources.Resources.saveHS
        Me.tsbEsporta.ImageTransparentColor = System.Drawing.Color.Black
        Me.tsbEsporta.Name = "tsbEsporta"
        Me.tsbEsporta.Size = New System.Drawing.Size(23, 22)
        Me.tsbEsporta.Text = "ToolStripButton1"
        Me.tsbEsporta.ToolTipText = "Esporta Dati Nel Formato Specificato"
        '
        'cbExp
        '
        Me.cbExp.Items.AddRange(New Object() {"Excel", "Word", "PDF", "RTF"})
        Me.cbExp.Name = "cbExp"
        Me.cbExp.Size = New System.Drawing.Size(75, 25)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'bStampa
        '
        Me.bStampa.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bStampa.Image = My.Resources.Resources.PrintHS
        Me.bStampa.ImageTransparentColor = System.Drawing.Color.Black
        Me.bStampa.Name = "bStampa"
        Me.bStampa.Size = New System.Drawing.Size(23, 22)
        Me.bStampa.Text = "ToolStripButton1"
        Me.bStampa.ToolTipText = "Stampa"
        '
        'bAnteprima
        '
        Me.bAnteprima.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bAnteprima.Image = My.Resources.Resources.PrintPreviewHS
        Me.bAnteprima.ImageTransparentColor = System.Drawing.Color.Black
        Me.bAnteprima.Name = "bAnteprima"
        Me.bAnteprima.Size = New System.Drawing.Size(23, 22)
        Me.bAnteprima.Text = "ToolStripButton2"
        Me.bAnteprima.ToolTipText = "Anteprima Di Stampa"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'tsbTempo
        '
        Me.tsbTempo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbTempo.Image = CType(resources.GetObject("tsbTempo.Image"), System.Drawing.Image)
        Me.tsbTempo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbTempo.Name = "tsbTempo"
        Me.tsbTempo.Size = New System.Drawing.Size(23, 22)
        Me.tsbTempo.Text = "ToolStripButton1"
        Me.tsbTempo.ToolTipText = "Imposta Intervallo Di Tempo"
        '
        'tsbParDistr
        '
        Me.tsbParDistr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbParDistr.Image = My.Resources.Resources.FunctionHS
        Me.tsbParDistr.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbParDistr.Name = "tsbParDistr"
        Me.tsbParDistr.Size = New System.Drawing.Size(23, 22)
        Me.tsbParDistr.Text = "ToolStripButton1"
        Me.tsbParDistr.ToolTipText = "Imposta Parametri Distribuzione"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'bArchivio
        '
        Me.bArchivio.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bArchivio.Image = CType(resources.GetObject("bArchivio.Image"), System.Drawing.Image)
        Me.bArchivio.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bArchivio.Name = "bArchivio"
        Me.bArchivio.Size = New System.Drawing.Size(23, 22)
        Me.bArchivio.Text = "ToolStripButton1"
        Me.bArchivio.ToolTipText = "Imposta Archivio"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.Controls.Add(Me.lCamp, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lVarVal, 5, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lCampVal, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lDevVal, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lVar, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lMedia, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lMediaVal, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lDev, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lMin, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lMaxVal, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lMax, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lMinVal, 3, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(7, 19)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(761, 54)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'tslIngresso
        '
        Me.tslIngresso.Name = "tslIngresso"
        Me.tslIngresso.Size = New System.Drawing.Size(53, 22)
        Me.tslIngresso.Text = "Ingresso:"
        '
        'fStatistiche
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(801, 429)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.gbDistr)
        Me.Controls.Add(Me.gbVal)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fStatistiche"
        Me.Text = "Statistiche Ingressi"
        Me.gbVal.ResumeLayout(False)
        Me.gbDistr.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbVal As System.Windows.Forms.GroupBox
    Friend WithEvents gbDistr As System.Windows.Forms.GroupBox
    Friend WithEvents MyIstCtl As Istogramma.IstCtl
    Friend WithEvents lMedia As System.Windows.Forms.Label
    Friend WithEvents lMax As System.Windows.Forms.Label
    Friend WithEvents lMin As System.Windows.Forms.Label
    Friend WithEvents lMediaVal As System.Windows.Forms.Label
    Friend WithEvents lMaxVal As System.Windows.Forms.Label
    Friend WithEvents lMinVal As System.Windows.Forms.Label
    Friend WithEvents lCampVal As System.Windows.Forms.Label
    Friend WithEvents lCamp As System.Windows.Forms.Label
    Friend WithEvents lVarVal As System.Windows.Forms.Label
    Friend WithEvents lVar As System.Windows.Forms.Label
    Friend WithEvents lDevVal As System.Windows.Forms.Label
    Friend WithEvents lDev As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbCalcola As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cbIngressi As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbEsporta As System.Windows.Forms.ToolStripButton
    Friend WithEvents cbExp As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bStampa As System.Windows.Forms.ToolStripButton
    Friend WithEvents bAnteprima As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbTempo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbParDistr As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bArchivio As System.Windows.Forms.ToolStripButton
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tslIngresso As System.Windows.Forms.ToolStripLabel
End Class
