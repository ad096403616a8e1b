' Keeps UserPromptSection objects keyed by SectionId in insertion order. Every Add, Remove and
' Item set renumbers each section's SectionOrder to its 1-based position. The default SectionOrder
' setter instead swaps order numbers between two sections and does not renumber. The Item getter
' hands back a fresh section for unknown ids rather than failing.
Namespace WelroDex.Staff_OnBoarding
<Serializable> Public Class UserPromptSections
    Inherits clUnSortedList(Of String, UserPromptSection)
    Public Function ContainsSectionText(SectionText As String) As Boolean
        ContainsSectionText = False
        For aIndex As Long = 0 To Me.Count - 1
            ' The match ignores case, so "Bank" matches "BANK". The result stays False when no
            ' section matches.
            If Me.Values(aIndex).SectionText.ToUpper = SectionText.ToUpper Then
                Return True
            End If
        Next
    End Function
    Default Public Overloads Property SectionOrder(SectionId As String) As Integer
        Get
            Return Me.Item(SectionId).SectionOrder
        End Get
        Set(value As Integer)
            Dim aMaxOrder As Integer = -1
            Dim aSectionId As String = ""
            Dim aOrder As Integer
            For aIndex As Long = 0 To Me.Count - 1
                aOrder = Me.Values(aIndex).SectionOrder
                aMaxOrder = Math.Max(aMaxOrder, aOrder)
                ' If several sections share the requested number, the last one wins. If none has
                ' it, aSectionId stays "", and the write below falls on a throwaway section.
                If aOrder = value Then
                    aSectionId = Me.Values(aIndex).SectionId
                End If
            Next
            ' Example: with A=1, B=2 and C=3, setting SectionOrder("C")=1 gives A=3 and C=1. The
            ' next Add or Remove renumbers the sections by position, which undoes the swap.
            Me.Item(aSectionId).SectionOrder = Me.Item(SectionId).SectionOrder
            Me.Item(SectionId).SectionOrder = value
        End Set
    End Property
    Public Overloads Function Add(Sectiontext As String) As UserPromptSection
        Dim aUserPromptSection As UserPromptSection
        aUserPromptSection = New UserPromptSection(Sectiontext)
        ' A section whose id is already present is not added again. Reindexing runs either way.
        If Not Me.ContainsKey(aUserPromptSection.SectionId) Then
            Me.Add(aUserPromptSection.SectionId, aUserPromptSection)
        Else
            aUserPromptSection = Me.Item(Sectiontext)
        End If
        ReindexSectionOrder()
        Return aUserPromptSection
    End Function


    Public Overloads Sub Add(Section As UserPromptSection)
        If Not Me.ContainsKey(Section.SectionId) Then
            Me.Add(Section.SectionId, Section)
        End If
        ReindexSectionOrder()

    End Sub

    Public Overloads Sub Remove(Sectionid As String)
        If Me.ContainsKey(Sectionid) Then
            MyBase.Remove(Sectionid)
        End If
        ReindexSectionOrder()

    End Sub
    Public Overloads Sub Remove(Section As UserPromptSection)
        If Me.ContainsKey(Section.SectionId) Then
            ' This calls the String overload, which already reindexes, so the renumbering runs
            ' twice.
            Me.Remove(Section.SectionId)
        End If
        ReindexSectionOrder()
    End Sub

    Public Overloads Property Item(Sectionid As String) As UserPromptSection
        Get
            Dim aUserPromptsection As UserPromptSection
            If Me.ContainsKey(Sectionid) Then
                aUserPromptsection = MyBase.Item(Sectionid)
            Else
                ' The new section is not stored, so changes made to it are lost.
                aUserPromptsection = New UserPromptSection()
            End If
            Return aUserPromptsection
        End Get
        Set(value As UserPromptSection)
            ' The key overwrites the section's own SectionId, which keeps key and id in step.
            value.SectionId = Sectionid
            If Me.ContainsKey(Sectionid) Then
                MyBase.Item(Sectionid) = value
            Else
                Add(Sectionid, value)
            End If
            ReindexSectionOrder()
        End Set
    End Property
    Private Sub ReindexSectionOrder()
        Dim aBound As Long = Me.Count - 1
        For aIndex As Long = 0 To aBound
            ' Positions 0..Count-1 become orders 1..Count. For example, three sections get 1, 2
            ' and 3.
            Me.Values(aIndex).SectionOrder = aIndex + 1
        Next
    End Sub
    Public Function SectionIDS() As List(Of String)
        SectionIDS = New List(Of String)
        ' An empty collection yields an empty list.
        If Me.Count > 0 Then
            For Each aKey As String In Me.Keys
                SectionIDS.Add(aKey)
            Next
        End If
    End Function

End Class

End Namespace
