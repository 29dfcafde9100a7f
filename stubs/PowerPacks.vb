' Stand-in for Microsoft.VisualBasic.PowerPacks (no package serves it): the line shapes that
' frmMain's Designer draws. Only the members the Designer uses.
Namespace Global.Microsoft.VisualBasic.PowerPacks

    Public MustInherit Class Shape
        Public Property Name As String
        Public Property Anchor As System.Windows.Forms.AnchorStyles
        Friend MustOverride Sub Draw(g As System.Drawing.Graphics)
    End Class

    Public Class LineShape
        Inherits Shape
        Public Property X1 As Integer
        Public Property X2 As Integer
        Public Property Y1 As Integer
        Public Property Y2 As Integer

        Friend Overrides Sub Draw(g As System.Drawing.Graphics)
            g.DrawLine(System.Drawing.SystemPens.ControlDark, X1, Y1, X2, Y2)
        End Sub
    End Class

    ''' <summary>A see-through control behind its siblings that draws its shapes.</summary>
    Public Class ShapeContainer
        Inherits System.Windows.Forms.Control

        Public ReadOnly Property Shapes As New List(Of Shape)

        Public Sub New()
            SetStyle(System.Windows.Forms.ControlStyles.SupportsTransparentBackColor, True)
            BackColor = System.Drawing.Color.Transparent
        End Sub

        Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            For Each s As Shape In Shapes
                s.Draw(e.Graphics)
            Next
        End Sub
    End Class

End Namespace
