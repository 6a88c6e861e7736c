Namespace TALMEBEX.Infrastructure.Layout

    ''' <summary>The popup form the summaries inherit: the modified user and date, and a status bar.</summary>
    Public Class BaseClass_Simple_Popup : Inherits Form
        Protected WithEvents lblModifiedUser As New Label With {.AutoSize = True}
        Protected WithEvents lblModifiedDate As New Label With {.AutoSize = True}
        Protected WithEvents barBaseStatus As New StatusStrip

        Public Sub New()
            Font = New Font("Tahoma", 8)
            Controls.AddRange(New Windows.Forms.Control() {lblModifiedUser, lblModifiedDate, barBaseStatus})
        End Sub
    End Class
End Namespace
