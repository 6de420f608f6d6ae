Imports System.Reflection

''' <summary>
''' The embedded resources: My.Resources (base name "Genealogen.Resources") and the .resx of each
''' form whose designer reads resources.GetObject.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class ResourcesTests
    <Test>
    Public Sub EveryMyResourcesImageLoads()
        Dim typResources As Type = GetType(frmMain).Assembly.GetType("Genealogen.My.Resources.Resources")
        Dim intCount As Integer = 0
        For Each prop As PropertyInfo In typResources.GetProperties(BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public)
            If prop.PropertyType Is GetType(Bitmap) OrElse prop.PropertyType Is GetType(Icon) Then
                Assert.IsNotNull(prop.GetValue(Nothing), prop.Name)
                intCount += 1
            End If
        Next
        Assert.AreEqual(60, intCount)
    End Sub

    <Test>
    Public Sub FormsWithResxBuildTheirControls()
        For Each frm As Form In New Form() {New frmEditTag, New frmImport, New frmLineage, New frmMergeDuplicates, New frmNewTag, New frmPlaces,
                                            New frmPrint, New frmSearchPersonsWithoutConnections, New frmSettings, New frmTags}
            frm.Dispose()
        Next
        Using frm As New frmStatistics
            ' ils16.ImageStream holds the two images whose keys the designer names.
            Assert.AreEqual(2, frm.ils16.Images.Count)
            Assert.AreEqual("LineChart16", frm.ils16.Images.Keys(1))
        End Using
    End Sub
End Class
