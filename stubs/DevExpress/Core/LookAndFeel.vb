' Stand-in for the DevExpress controls: look-and-feel and skins. Skin names and palettes are kept; nothing is painted differently.
Imports System.Drawing

Namespace DevExpress.LookAndFeel

    Public Enum LookAndFeelStyle
        Flat = 0
        UltraFlat = 1
        Style3D = 2
        Office2003 = 3
        Skin = 4
    End Enum

    ''' <summary>A named colour palette of a skin (kept by name).</summary>
    Public Class SkinSvgPalette
        Public ReadOnly Property Name As String

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function

        Public Class WXI
            Public Shared ReadOnly Property Darkness As New SkinSvgPalette("Darkness")
            Public Shared ReadOnly Property Clearness As New SkinSvgPalette("Clearness")
            Public Shared ReadOnly Property Sharpness As New SkinSvgPalette("Sharpness")
            Public Shared ReadOnly Property OfficeBlack As New SkinSvgPalette("Office Black")
            Public Shared ReadOnly Property OfficeColorful As New SkinSvgPalette("Office Colorful")
            Public Shared ReadOnly Property OfficeDarkGray As New SkinSvgPalette("Office Dark Gray")
            Public Shared ReadOnly Property OfficeWhite As New SkinSvgPalette("Office White")
        End Class

        Public Class WXICompact
            Public Shared ReadOnly Property Darkness As New SkinSvgPalette("Darkness")
            Public Shared ReadOnly Property Clearness As New SkinSvgPalette("Clearness")
            Public Shared ReadOnly Property Sharpness As New SkinSvgPalette("Sharpness")
            Public Shared ReadOnly Property OfficeBlack As New SkinSvgPalette("Office Black")
            Public Shared ReadOnly Property OfficeColorful As New SkinSvgPalette("Office Colorful")
            Public Shared ReadOnly Property OfficeDarkGray As New SkinSvgPalette("Office Dark Gray")
            Public Shared ReadOnly Property OfficeWhite As New SkinSvgPalette("Office White")
        End Class
    End Class

    ''' <summary>Skin settings of a control or of the whole program (Default); kept, not painted.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class UserLookAndFeel
        Private Shared ReadOnly _default As New UserLookAndFeel

        Public Shared ReadOnly Property [Default] As UserLookAndFeel
            Get
                Return _default
            End Get
        End Property

        Public Property SkinName As String = "WXI"
        Public Property ActiveSvgPaletteName As String = ""
        Public Property Style As LookAndFeelStyle = LookAndFeelStyle.Skin
        Public Property UseDefaultLookAndFeel As Boolean = True

        Public Event StyleChanged As EventHandler

        Public ReadOnly Property ActiveSkinName As String
            Get
                If UseDefaultLookAndFeel AndAlso Me IsNot _default Then Return _default.SkinName
                Return SkinName
            End Get
        End Property

        Public Sub SetSkinStyle(skinName As String)
            Me.SkinName = skinName
            Style = LookAndFeelStyle.Skin
            UseDefaultLookAndFeel = False
            RaiseEvent StyleChanged(Me, EventArgs.Empty)
        End Sub

        Public Sub SetSkinStyle(skinName As String, paletteName As String)
            ActiveSvgPaletteName = paletteName
            SetSkinStyle(skinName)
        End Sub

        Public Sub SetSkinStyle(skinName As String, palette As SkinSvgPalette)
            SetSkinStyle(skinName, If(palette Is Nothing, "", palette.Name))
        End Sub

        Public Sub Assign(source As UserLookAndFeel)
            If source Is Nothing Then Return
            SkinName = source.SkinName : ActiveSvgPaletteName = source.ActiveSvgPaletteName
            Style = source.Style : UseDefaultLookAndFeel = source.UseDefaultLookAndFeel
        End Sub

    End Class

    ''' <summary>Component that sets the program-wide look and feel (UserLookAndFeel.Default).</summary>
    Public Class DefaultLookAndFeel
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property LookAndFeel As UserLookAndFeel
            Get
                Return UserLookAndFeel.Default
            End Get
        End Property

    End Class

End Namespace

Namespace DevExpress.Skins

    ''' <summary>Colours of a skin, looked up by name; the stand-in answers with the system colours.</summary>
    Public Class SkinColors
        Default Public ReadOnly Property Item(name As String) As Color
            Get
                Select Case name
                    Case "ControlText", "WindowText" : Return SystemColors.ControlText
                    Case "DisabledControl", "DisabledText" : Return SystemColors.GrayText
                    Case "HighLightText", "HighlightText" : Return SystemColors.HighlightText
                    Case "Highlight" : Return SystemColors.Highlight
                    Case "Control" : Return SystemColors.Control
                    Case "Window" : Return SystemColors.Window
                    Case "Info" : Return SystemColors.Info
                    Case "InfoText" : Return SystemColors.InfoText
                    Case Else : Return Color.FromName(name)
                End Select
            End Get
        End Property

    End Class

    Public Class Skin
        Public Property Name As String = ""
        Public ReadOnly Property Colors As New SkinColors
    End Class

    Public Class CommonSkins
        Public Shared Function GetSkin(provider As Object) As Skin
            Dim laf = TryCast(provider, DevExpress.LookAndFeel.UserLookAndFeel)
            Return New Skin With {.Name = If(laf Is Nothing, "", laf.ActiveSkinName)}
        End Function
    End Class

    Public Class SkinManager
        Private Shared ReadOnly _default As New SkinManager
        Public Shared ReadOnly Property [Default] As SkinManager
            Get
                Return _default
            End Get
        End Property

        Public Shared Sub EnableFormSkins()
        End Sub

        Public Shared Sub EnableMdiFormSkins()
        End Sub

        ''' <summary>Names of the skins the stand-in knows (the ones the programs set).</summary>
        Public ReadOnly Property Skins As New List(Of SkinContainer) From {
            New SkinContainer("WXI"), New SkinContainer("DevExpress Style"), New SkinContainer("DevExpress Dark Style")}

    End Class

    Public Class SkinContainer
        Public ReadOnly Property SkinName As String
        Public Sub New(name As String)
            SkinName = name
        End Sub
        Public Overrides Function ToString() As String
            Return SkinName
        End Function
    End Class

End Namespace
