' Loads and saves the application settings as XML in a file beside the running assembly, using
' XmlSerializer on clsAppSettings. Any error while reading gives default settings instead of an
' exception.
Imports System.Xml.Serialization


Friend Class clsSettingsManager

    Private Shared msFile As String = _
        System.IO.Path.GetDirectoryName(GetType(clsSettingsManager).Assembly.Location) & "\" & _
        "VisualScribeConfig.xml"

    Public Shared Function Load() As clsAppSettings
        Dim oSer As XmlSerializer
        Dim mfrRead As System.IO.FileStream = Nothing
        Dim oSettings As clsAppSettings
        Try

            oSer = New XmlSerializer(GetType(clsAppSettings))
            mfrRead = New System.IO.FileStream(msFile, IO.FileMode.Open, System.IO.FileAccess.Read)
            oSettings = DirectCast(oSer.Deserialize(mfrRead), clsAppSettings)
            mfrRead.Close()
            mfrRead = Nothing

        Catch ex As Exception
            ' The stream may still be open if deserialization failed, so it is closed before
            ' falling back to defaults.
            If mfrRead IsNot Nothing Then mfrRead.Close()
            oSettings = New clsAppSettings()
        End Try
        Return oSettings
    End Function

    Public Shared Sub Save(ByVal voSettings As clsAppSettings)

        Dim oSer As XmlSerializer
        Dim mfrWrite As System.IO.StreamWriter

        oSer = New XmlSerializer(GetType(clsAppSettings))
        If System.IO.File.Exists(msFile) Then
            ' Clears attributes such as read-only so the writer can overwrite an existing file.
            System.IO.File.SetAttributes(msFile, IO.FileAttributes.Normal)
        End If
        mfrWrite = New System.IO.StreamWriter(msFile)
        Try
            oSer.Serialize(mfrWrite, voSettings)
        Finally
            ' Closes the file whether or not serialization succeeded; errors in Save are not
            ' caught and still reach the caller.
            mfrWrite.Close()
        End Try
        mfrWrite = Nothing

    End Sub


End Class
