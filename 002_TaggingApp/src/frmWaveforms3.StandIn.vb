Partial Class frmWaveforms3

    ''' <summary>
    ''' The child-control collection the designer fills. The DevExpress stand-in's DirectXForm (a plain
    ''' XtraForm) has none, so the form's own Controls serve; remove this once the stand-in has it.
    ''' </summary>
    Private ReadOnly Property ChildControls As Control.ControlCollection
        Get
            Return Me.Controls
        End Get
    End Property

End Class
