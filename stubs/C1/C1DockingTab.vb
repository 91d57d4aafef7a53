' Stand-in for the ComponentOne docking tab (C1.Win.C1Command), which no registry here serves:
' a WinForms TabControl holding TabPages, with the properties that AP104's designer sets.
Namespace C1.Win.C1Command

    Public Enum TabStyleEnum
        [Default] = 0
    End Enum

    Public Enum VisualStyle
        Custom = 0
    End Enum

    Public Class C1DockingTab
        Inherits TabControl
        Implements ISupportInitialize

        Public Property TabStyle As TabStyleEnum
        Public Property VisualStyleBase As VisualStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1DockingTabPage
        Inherits TabPage
    End Class

End Namespace
