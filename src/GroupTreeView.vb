' Builds a tree of groups from an XmlDocument. RefreshTree turns each "Group" child of the
' document element into a root node, and AddGroup then adds nested "Group" elements under those
' nodes by recursion. Each node takes its text, key and tooltip from the element's Name attribute
' and its Tag from the ID attribute. Elements with any other name are skipped, along with
' everything beneath them. The constructor builds the tree once, and any later call to RefreshTree
' clears it and builds it again.
Imports System.Xml

Friend Class GroupTreeView
        Inherits System.Windows.Forms.TreeView
        ''' <summary>
        ''' Source document kept from the constructor; RefreshTree reads it again on every rebuild.
        ''' </summary>
        Private xmlDoc As XmlDocument
        Public Sub New(ByVal inXmlDoc As XmlDocument)
            MyBase.New()
            Me.xmlDoc = inXmlDoc
            RefreshTree()
        End Sub
        ''' <summary>
        ''' Walks only direct children: a Group nested inside a non-Group element is never reached.
        ''' A missing Name or ID attribute throws a NullReferenceException, which only RefreshTree's
        ''' Try catches.
        ''' </summary>
        Public Sub AddGroup(ByRef inXmlNode As XmlNode, ByRef inTreeNode As TreeNode)

            If inXmlNode.HasChildNodes Then
                Dim i As Integer
                Dim nodelist As XmlNodeList = inXmlNode.ChildNodes
                For i = 0 To nodelist.Count - 1
                    Dim tn As TreeNode
                    Dim xn As XmlNode = inXmlNode.ChildNodes.Item(i)
                    If (xn.Name.Equals("Group")) Then
                        tn = New TreeNode(xn.Attributes.ItemOf("Name").Value)
                        tn.Name = xn.Attributes.ItemOf("Name").Value
                        tn.ToolTipText = xn.Attributes.ItemOf("Name").Value
                        ' Tag holds the ID attribute as a String, not as a number.
                        tn.Tag = xn.Attributes.ItemOf("ID").Value
                        inTreeNode.Nodes.Add(tn)
                        ' Recursion depth follows the XML nesting depth, so Group inside Group
                        ' inside Group gives three tree levels.
                        AddGroup(xn, tn)
                    End If
                Next
            End If

        End Sub

        Public Sub RefreshTree()
            Try

                ' BeginUpdate stops repainting during the rebuild; EndUpdate in the Finally block
                ' turns it back on even when an exception is thrown.
                Me.BeginUpdate()
                Me.Nodes.Clear()

                ' A document with no root element makes DocumentElement Nothing and the next line
                ' throws; the empty Catch swallows it and leaves an empty tree.
                If IsNothing(xmlDoc) = False Then
                    If xmlDoc.DocumentElement.HasChildNodes = True Then


                        Dim i As Integer
                        Dim nodelist As XmlNodeList = xmlDoc.DocumentElement.ChildNodes
                        For i = 0 To nodelist.Count - 1
                            Dim tn As TreeNode
                            Dim xn As XmlNode = xmlDoc.DocumentElement.ChildNodes.Item(i)
                            If (xn.Name.Equals("Group")) Then
                                tn = New TreeNode(xn.Attributes.ItemOf("Name").Value)
                                tn.Name = xn.Attributes.ItemOf("Name").Value
                                tn.ToolTipText = xn.Attributes.ItemOf("Name").Value
                                tn.Tag = xn.Attributes.ItemOf("ID").Value
                                Me.Nodes.Add(tn)

                                AddGroup(xn, tn)
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
            Finally
                ' Any exception inside the Try is dropped silently, so the tree can be left half
                ' built, holding only the nodes added before the failure.
                Me.EndUpdate()
            End Try
        End Sub
    End Class
