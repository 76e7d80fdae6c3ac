Imports System.Reflection
Imports System.Resources
Imports Xunit

' Every form of the program is created (InitializeComponent reads its .resx) and every My.Resources
' property is read: a missing resource or one of the wrong type fails here.
Public Class RisorseFormTests

    ''' <summary>
    ''' Follows inner exceptions to the first resource failure and returns Nothing if there is none;
    ''' this reaches causes that the reflection call wraps.
    ''' </summary>
    Private Shared Function CausaRisorse(ex As Exception) As Exception
        While ex IsNot Nothing
            If TypeOf ex Is MissingManifestResourceException OrElse TypeOf ex Is InvalidCastException Then Return ex
            ex = ex.InnerException
        End While
        Return Nothing
    End Function

    <Fact>
    Public Sub OgniFormSiCreaConLeSueRisorse()
        Dim programma As Assembly = GetType(CubeOffice.rito).Assembly
        Dim mancanti As New List(Of String)
        Dim create As Integer = 0
        For Each t In programma.GetTypes()
            ' Only concrete form types with a parameterless constructor can be created through
            ' Activator; the others are skipped and not counted.
            If Not GetType(Form).IsAssignableFrom(t) OrElse t.IsAbstract OrElse t.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
            Try
                Using f As Form = CType(Activator.CreateInstance(t), Form)
                    create += 1
                End Using
            Catch ex As Exception
                ' Other exceptions are ignored, so that form neither fails the test nor counts as
                ' created.
                Dim causa = CausaRisorse(ex)
                If causa IsNot Nothing Then mancanti.Add(t.Name & ": " & causa.Message)
            End Try
        Next
        Assert.Empty(mancanti)
        ' Without this lower bound, creating almost no forms would still pass, since an empty
        ' failure list alone proves nothing.
        Assert.True(create > 40, "forms created: " & create)
    End Sub

    <Fact>
    Public Sub OgniRisorsaDelProgrammaSiLegge()
        Dim risorse As Type = GetType(CubeOffice.rito).Assembly.GetType("CubeOffice.My.Resources.Resources")
        Dim lette As Integer = 0
        For Each p In risorse.GetProperties(BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public)
            ' These accessors are the resource class's own plumbing, not resources, so they are
            ' neither read nor counted.
            If p.PropertyType Is GetType(ResourceManager) OrElse p.PropertyType Is GetType(Globalization.CultureInfo) Then Continue For
            Assert.NotNull(p.GetValue(Nothing))
            lette += 1
        Next
        ' Adding or removing a resource means changing this count.
        Assert.Equal(107, lette)
    End Sub
End Class
