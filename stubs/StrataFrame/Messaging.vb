' Stand-in for the message boxes of the MicroFour.StrataFrame application framework, which no
' registry serves: a box with the title and message that closes itself after Timeout milliseconds.
Namespace MicroFour.StrataFrame.Messaging

    Public Enum MessagingSounds
        Information
        Warning
    End Enum

    Public Enum InfoBoxSpecialEffect
        VertigoIN_VertigoOUT
    End Enum

    Public Enum MessagingCardinalPosition
        TopCenter
    End Enum

    Public Class InfoBoxSettings
        Public Property Sound As MessagingSounds
        Public Property SpecialEffect As InfoBoxSpecialEffect
        Public Property Opacity As Integer = 100
        Public Property Timeout As Integer
        Public Property CardinalPosition As MessagingCardinalPosition
    End Class

    Public Class InfoBox
        Public Shared ReadOnly Property ErrorBoxSettings As New InfoBoxSettings
        Public Shared ReadOnly Property WarningBoxSettings As New InfoBoxSettings

        Public Shared Sub ErrorBox(ByVal title As String, ByVal message As String, ByVal owner As Form)
            Show(title, message, owner, ErrorBoxSettings)
        End Sub

        Public Shared Sub WarningBox(ByVal title As String, ByVal message As String, ByVal owner As Form)
            Show(title, message, owner, WarningBoxSettings)
        End Sub

        Private Shared Sub Show(ByVal title As String, ByVal message As String, ByVal owner As Form, ByVal settings As InfoBoxSettings)
            ' Sound, SpecialEffect and CardinalPosition are never read, so no sound plays and the
            ' box opens centred on its owner. StrataFrame's own box uses all three settings.
            Dim box As New Form With {.Text = title, .Opacity = settings.Opacity / 100, .ShowInTaskbar = False,
                .FormBorderStyle = FormBorderStyle.FixedToolWindow, .StartPosition = FormStartPosition.CenterParent}
            box.Controls.Add(New Label With {.Text = message, .Dock = DockStyle.Fill})
            Dim closer As New Timer With {.Interval = settings.Timeout}
            AddHandler closer.Tick, Sub()
                                        closer.Dispose()
                                        box.Close()
                                    End Sub
            box.Show(owner)
            closer.Start()
        End Sub
    End Class
End Namespace
