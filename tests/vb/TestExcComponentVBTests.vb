Imports System.Windows.Forms
Imports ExcComponent
Imports Xunit

''' <summary>
''' Checks that the component's exception reaches its caller, both directly and through each button
''' of the form. Click presses a button while a timer closes every other open form and records its
''' title, so a modal box opened by the click is dismissed rather than blocking the test.
''' </summary>
Public Class TestExcComponentVBTests

    ''' <summary>
    ''' Clicks the shown form's button and returns the titles of the message boxes that the click opened.
    ''' </summary>
    Private Shared Function Click(form As Form, button As String) As List(Of String)
        Dim titles As New List(Of String)
        Using closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick,
                Sub()
                    ' ToList takes a copy first, because closing a form changes OpenForms while it
                    ' is being enumerated.
                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                        titles.Add(box.Text)
                        box.Close()
                    Next
                End Sub
            closer.Start()
            CType(form.Controls(button), Button).PerformClick()
        End Using
        Return titles
    End Function

    <Theory>
    <InlineData("Button1")>
    <InlineData("Button2")>
    Public Sub ButtonShowsTheComponentsException(button As String)
        Using form As New TestExcComponentVB.Form1()
            form.Show()
            Assert.Single(Click(form, button))
        End Using
    End Sub

    <Fact>
    Public Sub TestExceptionThrowsFromTheComponent()
        Dim ex = Assert.Throws(Of Exception)(Sub() Call New CExcComponent().TestException())
        Assert.Contains("component", ex.Message)
        ' Source defaults to the throwing method's assembly name, so this depends on TestException
        ' not being inlined.
        Assert.Equal("ExcComponent", ex.Source)
    End Sub
End Class
