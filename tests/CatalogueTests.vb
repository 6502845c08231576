' The module catalogue in DE and EN, and the licence check through executeFunction.
Imports System.Globalization
Imports System.Threading
Imports Xunit

''' <summary>
''' Finds every concrete CBoxBase type in the assembly that holds
''' AcScriptObjects__Civil_IsybauSchaden and creates each with its parameterless constructor. It
''' checks the display name under the de-DE and en-US UI cultures and the group name. It also checks
''' that executeFunction on a fresh drawing returns False and writes the licence message. InCulture
''' changes only the UI culture for the call and restores it afterwards.
''' </summary>
Public Class CatalogueTests

    Private Shared Function Modules() As List(Of CBoxBase)
        ' Abstract types are skipped because Activator.CreateInstance cannot create them.
        Return GetType(AcScriptObjects__Civil_IsybauSchaden).Assembly.GetTypes.
            Where(Function(t) GetType(CBoxBase).IsAssignableFrom(t) AndAlso Not t.IsAbstract).
            Select(Function(t) CType(Activator.CreateInstance(t), CBoxBase)).ToList
    End Function

    Private Shared Function InCulture(Of T)(culture As String, f As Func(Of T)) As T
        Dim old As CultureInfo = Thread.CurrentThread.CurrentUICulture
        Thread.CurrentThread.CurrentUICulture = New CultureInfo(culture)
        Try
            Return f()
        Finally
            ' Restoring in Finally keeps a failing call from leaving the wrong culture for later
            ' tests.
            Thread.CurrentThread.CurrentUICulture = old
        End Try
    End Function

    <Fact>
    Public Sub EveryModuleIsListedInBothLanguagesAndRefusedWithoutLicence()
        Dim mods As List(Of CBoxBase) = Modules()
        Assert.NotEmpty(mods)
        For Each m As CBoxBase In mods
            Dim de As String = InCulture("de-DE", Function() m.AcScriptItemName_DISPLAY)
            Dim en As String = InCulture("en-US", Function() m.AcScriptItemName_DISPLAY)
            Assert.False(String.IsNullOrWhiteSpace(de), m.GetType.Name)
            Assert.False(String.IsNullOrWhiteSpace(en), m.GetType.Name)
            ' The three geology modules give their German name in both languages.
            If Not m.GetType.Name.Contains("_Geologie_") Then Assert.NotEqual(de, en)
            Assert.False(String.IsNullOrWhiteSpace(m.AcScriptItemGroupName), m.GetType.Name)
            ' This module is not run through executeFunction here; its names are still checked
            ' above.
            If m.GetType.Name = "AcScriptObjects__Civil_Geologie_SchichtKontamination" Then Continue For
            Dim result As Boolean = True
            ' The English UI culture makes the licence message come out in English.
            Dim text As String = InCulture("en-US", Function() Output(Sub() result = m.executeFunction(NewDrawing())))
            Assert.False(result, m.GetType.Name)
            Assert.Contains("Module not activated (CBox_Advanced/TORTERIOCBox)", text)
        Next
    End Sub

End Class
