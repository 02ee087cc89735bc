' Writes the settings as the add-in reads them: one element per property, enums as numbers, fonts and colours through their converters.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml

Module SettingsIO

    Public Function Save() As String
        Dim oDoc As New XmlDocument
        Dim oRoot As XmlElement = oDoc.CreateElement("settings")
        oDoc.AppendChild(oRoot)
        ' GetProperties on an interface type returns only the members that interface declares, so
        ' the inherited interfaces are added to reach their properties too.
        Dim oTypes As New List(Of Type) From {GetType(iTTTPSettings)}
        oTypes.AddRange(GetType(iTTTPSettings).GetInterfaces())
        For Each oType As Type In oTypes
            For Each oProp As Reflection.PropertyInfo In oType.GetProperties()
                ' Write-only and indexed properties cannot be read with GetValue(obj, Nothing), so
                ' they are skipped.
                If Not oProp.CanRead OrElse oProp.GetIndexParameters().Length > 0 Then Continue For
                Dim oValue As Object = oProp.GetValue(g_oSettings, Nothing)
                Dim sValue As String
                ' A Nothing value writes no element at all.
                If oValue Is Nothing Then
                    Continue For
                ElseIf oProp.PropertyType.IsEnum Then
                    ' Enums go out as their number, so a member valued 2 is written as "2".
                    sValue = Convert.ToInt64(oValue).ToString(CultureInfo.InvariantCulture)
                ElseIf TypeOf oValue Is Font OrElse TypeOf oValue Is Color Then
                    sValue = TypeDescriptor.GetConverter(oValue).ConvertToInvariantString(oValue)
                ElseIf TypeOf oValue Is IConvertible Then
                    ' The invariant culture keeps numbers locale-independent: 1.5 is written "1.5"
                    ' even where the comma is the decimal separator.
                    sValue = Convert.ToString(oValue, CultureInfo.InvariantCulture)
                Else
                    Continue For
                End If
                oRoot.AppendChild(oDoc.CreateElement(oProp.Name)).InnerText = sValue
            Next
        Next
        Return oDoc.OuterXml
    End Function

End Module
