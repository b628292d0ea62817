<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSelectGenre
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectGenre))
        btnCancel = New DevExpress.XtraEditors.SimpleButton()
        btnSelect = New DevExpress.XtraEditors.SimpleButton()
        lbxGenres = New DevExpress.XtraEditors.ListBoxControl()
        TreeList1 = New DevExpress.XtraTreeList.TreeList()
        CType(lbxGenres, ComponentModel.ISupportInitialize).BeginInit()
        CType(TreeList1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Location = New Point(219, 388)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(75, 23)
        btnCancel.TabIndex = 1
        btnCancel.Text = "Cancel"
        ' 
        ' btnSelect
        ' 
        btnSelect.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSelect.Location = New Point(138, 388)
        btnSelect.Name = "btnSelect"
        btnSelect.Size = New Size(75, 23)
        btnSelect.TabIndex = 2
        btnSelect.Text = "Select"
        ' 
        ' lbxGenres
        ' 
        lbxGenres.Items.AddRange(New Object() {"-Alternative", "Art Punk", "Alternative Rock", "College Rock", "Crossover Thrash", "Crust Punk", "Experimental Rock", "Folk Punk", "Goth / Gothic Rock", "Grunge", "Hardcore Punk", "Hard Rock", "Indie Rock", "Lo-fi", "New Wave", "Progressive Rock", "Punk", "Shoegaze", "Steampunk", "-Blues", "Acoustic Blues", "Chicago Blues", "Classic Blues", "Contemporary Blues", "Country Blues", "Delta Blues", "Electric Blues", "Ragtime Blues", "-Classical", "Avant-Garde", "Baroque", "Chamber Music", "Chant", "Choral", "Classical Crossover", "Contemporary Classical", "Early Music", "Expressionist", "High Classical", "Impressionist", "Medieval", "Minimalism", "Modern Composition", "Opera", "Orchestral", "Renaissance", "Romantic (early period)", "Romantic (later period)", "Wedding Music", "-Country", "Alternative Country", "Americana", "Bluegrass", "Contemporary Bluegrass", "Contemporary Country", "Country Gospel", "Country Pop", "Honky Tonk", "Outlaw Country", "Traditional Bluegrass", "Traditional Country", "Urban Cowboy", "- Dance", "Club", "Breakcore", "Breakbeat", "Brostep", "Chillstep", "Deep House", "Dubstep", "Electro House", "Electroswing", "Eurodance", "Exercise", "Future Garage", "Garage", "Glitch Hop", "Glitch Pop", "Grime", "Hardcore", "Hard Dance", "Horrorcore", "House", "Jackin House", "Jungle", "Liquid Dub", "Regstep", "Speedcore", "Techno", "Trance", "Trap", "-Easy Listening", "Bop", "Lounge", "Swing", "-Electronic", "2-Step", "8bit", "Ambient", "Bassline", "Chillwave", "Chiptune", "Crunk", "Downtempo", "Drum & Bass", "Electro", "Electro-swing", "Electronica", "Electronic Rock", "Hardstyle", "Experimental", "Industrial", "Trip Hop", "-Hip-Hop/Rap", "Alternative Rap", "Bounce", "Dirty South", "East Coast Rap", "Gangsta Rap", "Hardcore Rap", "Hip-Hop", "Latin Rap", "Old School Rap", "Rap", "Turntablism", "Underground Rap", "West Coast Rap", "-Instrumental", "-J-Pop", "J-Rock", "J-Synth", "J-Ska", "J-Punk", "-Jazz", "Acid Jazz", "Avant-Garde Jazz", "Bebop", "Big Band", "Blue Note", "Contemporary Jazz", "Cool", "Crossover Jazz", "Dixieland", "Ethio-jazz", "Fusion", "Gypsy Jazz", "Hard Bop", "Latin Jazz", "Mainstream Jazz", "Ragtime", "Smooth Jazz", "Trad Jazz", "-Latin", "Alternativo & Rock Latino", "Argentine tango", "Baladas y Boleros", "Bossa Nova", "Brazilian", "Contemporary Latin", "Cumbia", "Flamenco", "Latin Jazz", "Nuevo Flamenco", "Pop Latino", "Portuguese fado", "Raíces", "Reggaeton y Hip-Hop", "Regional Mexicano", "Salsa y Tropical", "-New Age", "Environmental", "Healing", "Meditation", "Nature", "Relaxation", "Travel", "-Pop", "Adult Contemporary", "Britpop", "Bubblegum Pop", "Chamber Pop", "Dance Pop", "Dream Pop", "Electro Pop", "Orchestral Pop", "Pop/Rock", "Pop Punk", "Power Pop", "Soft Rock", "Synthpop", "Teen Pop", "-R&B/Soul", "Contemporary R&B", "Disco", "Doo Wop", "Funk", "Modern Soul", "Motown", "Neo-Soul", "Northern Soul", "Psychedelic Soul", "Quiet Storm", "Soul", "Soul Blues", "Southern Soul", "-Reggae", "2-Tone", "Dancehall", "Dub", "Roots Reggae", "Ska", "-Rock", "Acid Rock", "Adult-Oriented Rock", "Afro Punk", "Adult Alternative", "Alternative Rock", "American Trad Rock", "Anatolian Rock", "Arena Rock", "Art Rock", "Blues-Rock", "British Invasion", "Cock Rock", "Death Metal", "Doom Metal", "Glam Rock", "Gothic Metal", "Grind Core", "Hair Metal", "Hard Rock", "Math Metal", "Math Rock", "Metal", "Metal Core", "Noise Rock", "Jam Bands", "Post Punk", "Progressive Rock", "Progressive Metal ", "Psychedelic", "Rock & Roll", "Rockabilly", "Roots Rock", "Singer/Songwriter", "Southern Rock", "Spazzcore", "Stoner Metal", "Surf", "Technical Death Metal", "Tex-Mex", "Time Lord Rock (Trock)", "Trash Metal", "-Singer/Songwriter", "Alternative Folk", "Contemporary Folk", "Contemporary Singer/Songwriter", "Indie Folk", "Folk-Rock", "Love Song", "New Acoustic", "Traditional Folk", "-Soundtrack", "Foreign Cinema", "Movie Soundtrack", "Musicals", "Original Score", "Soundtrack", "TV Soundtrack", "-Tex-Mex", "Chicano", "Classic", "Conjunto", "Conjunto Progressive", "New Mex", "Tex-Mex", "-Vocal", "A cappella", "Barbershop", "Doo-wop", "Gregorian Chant", "Standards", "Traditional Pop", "Vocal Jazz", "Vocal Pop", "-World", "Africa", "Afro-Beat", "Afro-Pop", "Asia", "Australia", "Cajun", "Calypso", "Caribbean", "Carnatic", "Celtic", "Celtic Folk", "Contemporary Celtic", "Coupé-décalé", "Dangdut", "Drinking Songs", "Drone", "Europe", "France", "Hawaii", "Hindustani", "Indian Ghazal", "Indian Pop", "Japan", "Japanese Pop", "Klezmer", "Mbalax", "Middle East", "North America", "Ode", "Piphat", "Polka", "Soca", "South Africa", "South America", "Traditional Celtic", "Worldbeat", "Zydeco"})
        lbxGenres.Location = New Point(12, 388)
        lbxGenres.Name = "lbxGenres"
        lbxGenres.Size = New Size(120, 22)
        lbxGenres.TabIndex = 4
        lbxGenres.Visible = False
        ' 
        ' TreeList1
        ' 
        TreeList1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TreeList1.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point)
        TreeList1.Location = New Point(12, 4)
        TreeList1.Name = "TreeList1"
        TreeList1.Size = New Size(282, 378)
        TreeList1.TabIndex = 5
        ' 
        ' frmSelectGenre
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(306, 423)
        ControlBox = False
        Controls.Add(TreeList1)
        Controls.Add(lbxGenres)
        Controls.Add(btnSelect)
        Controls.Add(btnCancel)
        FormBorderStyle = FormBorderStyle.FixedSingle
        IconOptions.Icon = CType(resources.GetObject("frmSelectGenre.IconOptions.Icon"), Icon)
        MinimumSize = New Size(300, 434)
        Name = "frmSelectGenre"
        StartPosition = FormStartPosition.CenterParent
        Text = "Select a Genre"
        CType(lbxGenres, ComponentModel.ISupportInitialize).EndInit()
        CType(TreeList1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSelect As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbxGenres As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
End Class
