''' <summary>The keep-outs of a CAD model whose export settings were changed: each keep-out's name,
''' the side of the board it is on.</summary>
<Serializable>
Public Class clsModifiedKeepouts

    Public Class clsModifiedKeepout
        Public KeepoutName As String = ""
        ''' <summary>The side as written to the model's custom properties.</summary>
        Public BoardSide As String = ""
        Public OnTop As Boolean = True
    End Class

    Public listModifedKeepouts As New List(Of clsModifiedKeepout)

End Class
