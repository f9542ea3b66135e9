' Stand-in for Windows' speech grammar documents: they only hold the phrase lists.
Namespace System.Speech.Recognition.SrgsGrammar
    Public Class SrgsDocument
        Public ReadOnly Property Rules As New List(Of SrgsRule)
        Public Property Root As SrgsRule
    End Class

    Public Class SrgsRule
        Public ReadOnly Property Elements As New List(Of SrgsOneOf)

        ''' <summary>
        ''' Drops the id, which the real SrgsRule keeps as Id.
        ''' </summary>
        Public Sub New(id As String)
        End Sub

        Public Sub Add(element As SrgsOneOf)
            Elements.Add(element)
        End Sub
    End Class

    Public Class SrgsOneOf
        Public ReadOnly Property Items As String()

        Public Sub New(ParamArray items As String())
            Me.Items = items
        End Sub
    End Class
End Namespace
