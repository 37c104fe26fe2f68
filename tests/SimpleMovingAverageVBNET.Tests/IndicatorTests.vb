''' <summary>
''' Feeds both indicator versions a period of 3 and bars 1, 2, 3, 4, NaN, 5, and checks that each
''' shows no plot until three valid values stand, then 2 and 3, no plot at the invalid bar, then 4,
''' the mean of 3, 4 and 5, since the NaN bar is skipped.
''' </summary>
Public Class IndicatorTests
    <Theory>
    <InlineData(GetType(SimpleMovingAverage1VBNET.MainIDL))>
    <InlineData(GetType(SimpleMovingAverage2VBNET.MainIDL))>
    Public Sub PlotsTheMeanOfTheLastThreeValidBars(indicator As Type)
        Dim chart As New Chart(CType(Activator.CreateInstance(indicator), IIDLIndicator), "3")
        Dim plots = {1, 2, 3, 4, Double.NaN, 5}.Select(Function(v) chart.AddBar(v)).ToArray()
        Assert.Equal(New Double?() {Nothing, Nothing, 2, 3, Nothing, 4}, plots)
    End Sub
End Class
