Namespace DungeonMaster

    Partial Public Class Dragger

        Inherits System.ComponentModel.Component

        Public Sub New(ByVal Control As Control)
            MyBase.New()
            Me.Control = Control
        End Sub

    End Class

End Namespace
