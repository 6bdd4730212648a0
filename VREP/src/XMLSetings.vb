Imports System.Xml

''' =======================================================================================
''' TRIDA     : XMLSetings
''' PARENT    : 
''' DATE      : 21.3.2014, 13:30:11
''' =======================================================================================
Public Class XMLSetings


  'XML objekt
  Private g_XMLSettings As XmlDocument
  ''' <summary>
  ''' Name of the My.Settings entry that both loading and saving use.
  ''' </summary>
  Private g_Settings As String
  ''' <summary>
  ''' Only the constructor sets this, when it adds missing top elements, so settings that are
  ''' already complete are not saved again.
  ''' </summary>
  Private g_ToUpdate As Boolean = False
  Private g_NodeId As String

  ''' <summary>
  ''' Keeps an XML document in one My.Settings string entry and writes the whole document back after
  ''' every change. SetCurrentNode must run before SetAttribut or GetAttribut, because both select
  ''' by the XPath it stores in g_NodeId.
  ''' </summary>
  Public Sub New(ByVal p_Settings As String, ByVal p_TopElements() As String)
    g_Settings = p_Settings
    My.Settings.Reload()

    g_XMLSettings = New XmlDocument()
    ' The stored value must already be well-formed XML whose root is App, because the loop below
    ' appends to the App node.
    g_XMLSettings.LoadXml(CStr(My.Settings.Item(p_Settings)))

    For Each p_TopElement As String In p_TopElements
      If g_XMLSettings.SelectSingleNode("App/" & p_TopElement) Is Nothing Then
        Dim oElement As XmlElement
        oElement = g_XMLSettings.CreateElement(p_TopElement)
        g_XMLSettings.SelectSingleNode("App").AppendChild(oElement)
        g_ToUpdate = True
      End If
    Next
    ' This saves only when some top element was missing.
    CheckToUpdate()
  End Sub

  Sub Add(ByVal p_Master As String, ByVal p_Key As String, ByVal p_Value As String)
    Dim oElement As XmlElement
    oElement = g_XMLSettings.CreateElement(p_Key)
    g_XMLSettings.SelectSingleNode(p_Master).AppendChild(oElement).InnerText = p_Value
    CheckToUpdate(True)
  End Sub

  Sub SetCurrentNode(ByVal p_Key As String, ByVal p_Id As String, ByVal p_Value As String)
    ' For example, SetCurrentNode("App/Users/User", "id", "5") stores App/Users/User[@id='5'].
    g_NodeId = p_Key + "[@" & p_Id & "='" & p_Value & "']"
  End Sub

  Sub SetAttribut(ByVal p_Attribut As String, ByVal p_NewValue As String)
    g_XMLSettings.SelectSingleNode(g_NodeId).Attributes(p_Attribut).Value = p_NewValue
    CheckToUpdate(True)
  End Sub

  Function GetAttribut(ByVal p_attribut As String) As String
    If Not IsNothing(g_XMLSettings.SelectSingleNode(g_NodeId)) Then
      ' The node must have the named attribute. When no node matches, Nothing is returned instead.
      Return g_XMLSettings.SelectSingleNode(g_NodeId).Attributes(p_attribut).Value
    Else
      Return Nothing
    End If
  End Function

  Function Count(ByVal p_Master As String) As Long
    ' The count includes every child node, text nodes too, not only elements.
    Return g_XMLSettings.SelectSingleNode(p_Master).ChildNodes.Count
  End Function

  Function Nodes(ByVal p_Master As String) As XmlNodeList
    Return g_XMLSettings.SelectNodes(p_Master)
  End Function

  Sub AddAttributes(ByVal p_Master As String, ByVal p_Key As String, ByVal p_Values(,) As String)
    Dim oElementMaster As XmlElement = CType(g_XMLSettings.SelectSingleNode(p_Master), XmlElement)
    Dim oElementKey As XmlElement = g_XMLSettings.CreateElement(p_Key)

    ' Each row of p_Values is one attribute: column 0 holds its name and column 1 its value.
    For current As Integer = 0 To p_Values.GetLength(0) - 1
      Dim oAttribute As XmlAttribute = g_XMLSettings.CreateAttribute(p_Values(current, 0))
      oElementKey.Attributes.Append(oAttribute).Value = p_Values(current, 1)
    Next
    oElementMaster.AppendChild(oElementKey)
    CheckToUpdate(True)
  End Sub

  Sub Delete(ByVal p_Key As String, ByVal p_Id As String, ByVal p_Value As String)
    Dim oNodePath As String
    oNodePath = p_Key + "[@" & p_Id & "='" & p_Value & "']"
    ' Only the first node that matches the path is removed.
    g_XMLSettings.SelectSingleNode(oNodePath).ParentNode.RemoveChild(g_XMLSettings.SelectSingleNode(oNodePath))
    CheckToUpdate(True)
  End Sub

  Sub DeleteSubNodes(ByVal p_Master As String)
    ' RemoveAll also removes the attributes of p_Master, not only its children.
    g_XMLSettings.SelectSingleNode(p_Master).RemoveAll()
    CheckToUpdate(True)
  End Sub

  Sub CheckToUpdate(Optional ByVal p_Force As Boolean = False)
    If p_Force OrElse g_ToUpdate Then
      ' The whole document is serialised back into the setting and saved at once.
      My.Settings.Item(g_Settings) = g_XMLSettings.OuterXml
      My.Settings.Save()
      g_ToUpdate = False
    End If
  End Sub

End Class
