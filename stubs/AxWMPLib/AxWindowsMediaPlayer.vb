' Stand-in for the Windows Media Player ActiveX control (AxWMPLib), which needs COM and is not to be
' had here. It holds what the designer sets and the URL, and plays nothing: setting a URL starts
' "playing" it and Ctlcontrols.stop() stops that.
Namespace AxWMPLib

    Public Class AxWindowsMediaPlayer
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Private _url As String = ""
        Public Property OcxState As System.Windows.Forms.AxHost.State
        Public ReadOnly Property Ctlcontrols As New PlayerControls(Me)
        Public Property Playing As Boolean

        Public Property URL As String
            Get
                Return _url
            End Get
            Set(ByVal value As String)
                _url = value
                If value <> "" Then Playing = True
            End Set
        End Property

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Class PlayerControls
            Private ReadOnly _player As AxWindowsMediaPlayer

            Public Sub New(ByVal player As AxWindowsMediaPlayer)
                _player = player
            End Sub

            Public Sub [stop]()
                _player.Playing = False
            End Sub
        End Class
    End Class

End Namespace
