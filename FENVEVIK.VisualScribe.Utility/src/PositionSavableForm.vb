Imports System.Xml

''' <summary>
''' Form that remembers its place: on close its bounds (and whatever a derived form adds in
''' SaveFormPosDetails) go to FormPositions.xml beside this assembly, one FORM node per form type;
''' on load they are read back through RestoreFormPosDetails. Derived forms store pane sizes as
''' percentages of the client area, so they follow a restored form size.
''' </summary>
Public Class PositionSavableForm
    Inherits System.Windows.Forms.Form

    Private Shared msFile As String = _
        System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(PositionSavableForm).Assembly.Location), "FormPositions.xml")

    ''' <summary>
    ''' The node of this form type in the positions file, created when vbCreate is set.
    ''' </summary>
    Private Function poFormNode(ByVal voDoc As XmlDocument, ByVal vbCreate As Boolean) As XmlElement
        If System.IO.File.Exists(msFile) Then voDoc.Load(msFile)
        If voDoc.DocumentElement Is Nothing Then voDoc.AppendChild(voDoc.CreateElement("FORMPOSITIONS"))
        Dim oNode As XmlElement = CType(voDoc.DocumentElement.SelectSingleNode("FORM[@Name='" & Me.GetType.FullName & "']"), XmlElement)
        If oNode Is Nothing AndAlso vbCreate Then
            oNode = voDoc.CreateElement("FORM")
            oNode.SetAttribute("Name", Me.GetType.FullName)
            voDoc.DocumentElement.AppendChild(oNode)
        End If
        Return oNode
    End Function

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Not Me.DesignMode Then
            ' A missing or unreadable file leaves the designer's place and size.
            Try
                Dim oNode As XmlElement = poFormNode(New XmlDocument, False)
                If oNode IsNot Nothing Then RestoreFormPosDetails(oNode)
            Catch
            End Try
        End If
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)
        If Not Me.DesignMode Then
            ' Failing to write the file (read-only folder) never stops the form closing.
            Try
                Dim oDoc As New XmlDocument
                Dim oNode As XmlElement = poFormNode(oDoc, True)
                oNode.RemoveAll()
                oNode.SetAttribute("Name", Me.GetType.FullName)
                SaveFormPosDetails(oNode)
                oDoc.Save(msFile)
            Catch
            End Try
        End If
        MyBase.OnFormClosed(e)
    End Sub

    ''' <summary>
    ''' Writes the normal (not maximised or minimised) bounds and whether the form was maximised.
    ''' </summary>
    Protected Overridable Sub SaveFormPosDetails(ByVal voSaveToNode As XmlNode)
        Dim oBounds As Rectangle = IIf(Me.WindowState = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
        Dim oElem As XmlElement = CType(voSaveToNode, XmlElement)
        oElem.SetAttribute("X", CStr(oBounds.X))
        oElem.SetAttribute("Y", CStr(oBounds.Y))
        oElem.SetAttribute("W", CStr(oBounds.Width))
        oElem.SetAttribute("H", CStr(oBounds.Height))
        oElem.SetAttribute("Max", IIf(Me.WindowState = FormWindowState.Maximized, "1", "0"))
    End Sub

    ''' <summary>
    ''' A saved place that lies on no screen any more is not used; the size still is.
    ''' </summary>
    Protected Overridable Sub RestoreFormPosDetails(ByVal voFromNode As XmlNode)
        Dim oElem As XmlElement = CType(voFromNode, XmlElement)
        If oElem.GetAttribute("W") = "" Then Exit Sub
        Dim oBounds As New Rectangle(CInt(Val(oElem.GetAttribute("X"))), CInt(Val(oElem.GetAttribute("Y"))), _
                                     CInt(Val(oElem.GetAttribute("W"))), CInt(Val(oElem.GetAttribute("H"))))
        If Me.FormBorderStyle = FormBorderStyle.Sizable OrElse Me.FormBorderStyle = FormBorderStyle.SizableToolWindow Then
            Me.Size = oBounds.Size
        End If
        If Screen.FromRectangle(oBounds).WorkingArea.IntersectsWith(oBounds) Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = oBounds.Location
        End If
        If oElem.GetAttribute("Max") = "1" Then Me.WindowState = FormWindowState.Maximized
    End Sub

    Protected Function WidthCoordToPercent(ByVal vnWidth As Integer) As Single
        Return CSng(vnWidth * 100 / Me.ClientSize.Width)
    End Function

    Protected Function HeightCoordToPercent(ByVal vnHeight As Integer) As Single
        Return CSng(vnHeight * 100 / Me.ClientSize.Height)
    End Function

    Protected Function PercentToWidthCoord(ByVal vsngPercent As Single) As Integer
        Return CInt(vsngPercent * Me.ClientSize.Width / 100)
    End Function

    Protected Function PercentToHeightCoord(ByVal vsngPercent As Single) As Integer
        Return CInt(vsngPercent * Me.ClientSize.Height / 100)
    End Function
End Class
