' Stand-in for the ComponentOne light sizer (C1.Win.C1Sizer), which no registry here serves.
' While Enabled, it scales the controls of its form in proportion to the form's client size,
' measured from the size the form had when the sizer was last enabled.
Namespace C1.Win.C1Sizer

    Public Class C1SizerLight
        Inherits Component
        Implements ISupportInitialize

        Private mForm As Form
        Private mEnabled As Boolean
        Private mBaseSize As Size
        Private mBounds As New Dictionary(Of Control, Rectangle)

        ' Fonts keep their size whatever this says.
        Public Property ResizeFonts As Boolean

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property Enabled As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal value As Boolean)
                mEnabled = value
                If value AndAlso mForm IsNot Nothing Then
                    mBaseSize = mForm.ClientSize
                    mBounds.Clear()
                    Remember(mForm)
                End If
            End Set
        End Property

        ' The form to watch; the flag is the designer's and the stand-in has no use for it.
        Public Sub SetAutoResize(ByVal frm As Form, ByVal flag As Boolean)
            mForm = frm
            AddHandler frm.Resize, AddressOf Form_Resize
        End Sub

        Private Sub Remember(ByVal parent As Control)
            For Each ctl As Control In parent.Controls
                mBounds(ctl) = ctl.Bounds
                Remember(ctl)
            Next
        End Sub

        Private Sub Form_Resize(ByVal sender As Object, ByVal e As EventArgs)
            If Not mEnabled OrElse mBaseSize.Width = 0 OrElse mBaseSize.Height = 0 Then Exit Sub
            Dim fx As Single = mForm.ClientSize.Width / mBaseSize.Width
            Dim fy As Single = mForm.ClientSize.Height / mBaseSize.Height
            mForm.SuspendLayout()
            For Each pair As KeyValuePair(Of Control, Rectangle) In mBounds
                Dim r As Rectangle = pair.Value
                pair.Key.Bounds = New Rectangle(CInt(r.X * fx), CInt(r.Y * fy), CInt(r.Width * fx), CInt(r.Height * fy))
            Next
            mForm.ResumeLayout()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
