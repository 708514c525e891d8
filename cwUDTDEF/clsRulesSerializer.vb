Imports System.Globalization
Imports System.Xml

''' <summary>
''' Reads and writes filter rule files (.cwf). The file is XML: a FilterRules element holding
''' one Rule element per rule, with the kind of entity (its number), the property, the condition
''' and the value as attributes. Files of the earlier format hold one rule per line, the same four
''' fields separated by tabs.
''' </summary>
Public Class clsRulesSerializer

    Private Const RootName As String = "FilterRules"

    ''' <summary>Reads a rule file; Success is False (and Nothing returned) when the file is not
    ''' one of this format.</summary>
    Public Function LoadRules(ByVal FileName As String, ByRef Success As Boolean) As clsRules
        Success = False
        Try
            Dim doc As New XmlDocument
            doc.Load(FileName)
            If doc.DocumentElement Is Nothing OrElse doc.DocumentElement.Name <> RootName Then Return Nothing
            Dim objRules As New clsRules
            For Each node As XmlNode In doc.DocumentElement.SelectNodes("Rule")
                Dim el As XmlElement = CType(node, XmlElement)
                objRules.AddRule(CType(Integer.Parse(el.GetAttribute("geometry"), CultureInfo.InvariantCulture), clsBaseComponent.ComponentType),
                                 el.GetAttribute("property"),
                                 CType([Enum].Parse(GetType(clsRules.enmCondition), el.GetAttribute("condition"), True), clsRules.enmCondition),
                                 el.GetAttribute("value"))
            Next
            Success = True
            Return objRules
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>Reads a rule file of the earlier format (tab-separated lines); Success is False
    ''' when a line is not a rule.</summary>
    Public Function LoadRulesFromEarlierFile(ByVal FileName As String, ByRef Success As Boolean) As clsRules
        Success = False
        Try
            Dim objRules As New clsRules
            For Each line As String In File.ReadAllLines(FileName)
                If line.Trim() = "" Then Continue For
                Dim fields As String() = line.Split(ControlChars.Tab)
                If fields.Length < 4 Then Return Nothing
                objRules.AddRule(CType(Integer.Parse(fields(0), CultureInfo.InvariantCulture), clsBaseComponent.ComponentType),
                                 fields(1),
                                 CType([Enum].Parse(GetType(clsRules.enmCondition), fields(2), True), clsRules.enmCondition),
                                 fields(3))
            Next
            Success = True
            Return objRules
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>Writes the rules to a file; False when it could not be written.</summary>
    Public Function SaveRules(ByVal FileName As String, ByVal objRules As clsRules) As Boolean
        Try
            Dim settings As New XmlWriterSettings With {.Indent = True, .Encoding = New UTF8Encoding(False)}
            Using writer As XmlWriter = XmlWriter.Create(FileName, settings)
                writer.WriteStartElement(RootName)
                If objRules IsNot Nothing Then
                    For Each objRule As clsRules.clsRule In objRules.Rules
                        writer.WriteStartElement("Rule")
                        writer.WriteAttributeString("geometry", CInt(objRule.RuleGeometry).ToString(CultureInfo.InvariantCulture))
                        writer.WriteAttributeString("property", objRule.PropertyName)
                        writer.WriteAttributeString("condition", objRule.Condition.ToString())
                        writer.WriteAttributeString("value", objRule.Value)
                        writer.WriteEndElement()
                    Next
                End If
                writer.WriteEndElement()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
