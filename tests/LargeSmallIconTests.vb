''' <summary>
''' The icons that LargeSmallIcon takes from a file, through the shell.
''' </summary>
Public Class LargeSmallIconTests

    <Fact>
    Public Sub PlaceholderIcon_GivesLargeAndSmallIcon()
        ' The green icon gives both sizes at index 0: a 32 by 32 large icon and a 16 by 16 small
        ' one.
        Using icon As New LargeSmallIcon(ProgramFixture.Icon("green"), 0)
            Assert.Equal(New Drawing.Size(32, 32), icon.LargeIcon.Size)
            Assert.Equal(New Drawing.Size(16, 16), icon.SmallIcon.Size)
        End Using
    End Sub

    <Fact>
    Public Sub FileWithoutIcon_GivesNoIcons()
        ' A JSON file holds no icon resources, so both handles stay zero and both properties are
        ' Nothing.
        Using icon As New LargeSmallIcon(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "xunit.runner.json"), 0)
            Assert.Null(icon.LargeIcon)
            Assert.Null(icon.SmallIcon)
        End Using
    End Sub
End Class
