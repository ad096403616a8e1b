Imports System.Xml

Namespace WelroDex.Xero

    Partial Public Module modXero

        ''' <summary>Employment basis as the employee post sends it (the member name is the value).</summary>
        Private Enum EmploymentBasis
            FULLTIME
            PARTTIME
            CASUAL
            LABOURHIRE
            SUPERINCOMESTREAM
        End Enum

        ''' <summary>Reason sent in place of a missing tax file number.</summary>
        Private Enum TfnExemptionCategory
            NOTQUOTED
            PENDING
            PENSIONER
            UNDER18
        End Enum

        Private Enum ResidencyStatus
            AUSTRALIANRESIDENT
            FOREIGNRESIDENT
            WORKINGHOLIDAYMAKER
        End Enum

        ''' <summary>Which field of a loaded super fund record is matched.</summary>
        Private Enum SuperMatchMode
            ByName
            ByUsi
            ByAbn
        End Enum

        ''' <summary>Status of a loaded super fund record; the status text is matched against the names.</summary>
        Private Enum CategoryFlag
            Active
            Expired
        End Enum

        ''' <summary>
        ''' Walks down Path from Nodes: each name picks the first node of that name in the current
        ''' list, and its children become the next list. outNodes gets the children of the last one.
        ''' </summary>
        Public Function DrillXMLNode(ByRef outError As String, ByVal Nodes As XmlNodeList, ByRef outNodes As XmlNodeList, ByVal ParamArray Path() As String) As Boolean
            Dim current As XmlNodeList = Nodes
            For Each name As String In Path
                Dim found As XmlNode = Nothing
                If current IsNot Nothing Then
                    For Each node As XmlNode In current
                        If node.Name = name Then
                            found = node
                            Exit For
                        End If
                    Next
                End If
                If found Is Nothing Then
                    outError = "XML node not found: " & name
                    Return False
                End If
                current = found.ChildNodes
            Next
            outNodes = current
            Return True
        End Function

        ''' <summary>
        ''' The text of the first node named Name in Nodes. outValue is left as it was when there is
        ''' no such node.
        ''' </summary>
        Public Function DrillXMLValue(ByRef outError As String, ByRef outValue As String, ByVal Nodes As XmlNodeList, ByVal Name As String) As Boolean
            If Nodes IsNot Nothing Then
                For Each node As XmlNode In Nodes
                    If node.Name = Name Then
                        outValue = node.InnerText
                        Return True
                    End If
                Next
            End If
            outError = "XML value not found: " & Name
            Return False
        End Function

        ''' <summary>Orders pay categories and tracking options by name.</summary>
        Private NotInheritable Class PayCategoryComparer
            Public Shared ReadOnly Instance As New PayCategoryComparer

            Public Function CompareByName(ByVal x As clsPayCat, ByVal y As clsPayCat) As Integer
                Return String.Compare(x.Name, y.Name)
            End Function

            Public Function CompareByNameAlt(ByVal x As clsPayCat, ByVal y As clsPayCat) As Integer
                Return String.Compare(x.Name, y.Name)
            End Function
        End Class

    End Module

End Namespace
