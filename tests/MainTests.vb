Public Class MainTests

    <Fact>
    Public Sub GetValueScansNumbersInSequence()
        Dim s As String = "10; 1.5,-2 L3"
        Dim i As Integer = 1
        Assert.Equal(10.0, GetValue(s, i))
        Assert.Equal(";", Mid(s, i, 1))
        Assert.Equal(1.5, GetValue(s, i))
        Assert.Equal(-2.0, GetValue(s, i))
        Assert.Equal(" ", Mid(s, i, 1))
        Assert.Equal(3.0, GetValue(s, i))
        Assert.Equal(0.0, GetValue(s, i))
        Assert.True(i > Len(s))
    End Sub

End Class
