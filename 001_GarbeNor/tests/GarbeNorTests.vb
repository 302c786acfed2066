Imports System.Drawing
Imports System.IO
Imports GarbeNor
Imports Xunit

Public Class GarbeNorTests

    <Fact>
    Public Sub Base64TrimsAndRoundTrips()
        ' The expected value is built from "héllo" without the spaces, so Encoder trims before
        ' encoding the UTF-8 bytes, and decoding returns the trimmed text.
        Dim encoded As String = Base64.Encoder("  héllo  ")
        Assert.Equal(Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("héllo")), encoded)
        Assert.Equal("héllo", Base64.Decoder(encoded))
        ' Decoder does not swallow bad input; the FormatException reaches the caller.
        Assert.Throws(Of FormatException)(Function() Base64.Decoder("not base64!"))
    End Sub

    <Fact>
    Public Sub Md5GivesThirtyTwoHexDigits()
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", Encrypt.md5("abc"))
        ' Both an empty string and Nothing make md5 throw ArgumentNullException.
        Assert.Throws(Of ArgumentNullException)(Function() Encrypt.md5(""))
        Assert.Throws(Of ArgumentNullException)(Function() Encrypt.md5(Nothing))
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", Encrypt.Enc("abc"))
        ' For ASCII text Enc matches md5, but "é" hashes the same as "?", so non-ASCII characters
        ' become question marks before hashing.
        Assert.Equal(Encrypt.Enc("?"), Encrypt.Enc("é"))
    End Sub

    <Fact>
    Public Sub UrlEncodesAndDecodes()
        ' Spaces become "+", hex digits are lowercase, and é is encoded as its two UTF-8 bytes,
        ' %c3%a9.
        Assert.Equal("a+b%2f%c3%a9%3f", URL.Encode("a b/é?"))
        Assert.Equal("a b/é?", URL.Decode("a+b%2f%c3%a9%3f"))
    End Sub

    <Fact>
    Public Sub RegexMatches()
        ' The result "Cat" shows that matching ignores case and that the spaces taken by \s* are
        ' trimmed from the result.
        Assert.Equal("Cat", GarbeNor.Regex.getString("a  Cat, a cat", "\s*CAT\b"))
        ' An invalid pattern such as "(" yields an empty string instead of an exception;
        ' getArrayList likewise returns an empty list.
        Assert.Equal("", GarbeNor.Regex.getString("a cat", "("))
        ' Unlike getString, getArrayList is case-sensitive here: "Cat" is not returned.
        Assert.Equal(New Object() {"cat", "cot"}, GarbeNor.Regex.getArrayList("Cat cat cot", "c.t").ToArray())
        Assert.Empty(GarbeNor.Regex.getArrayList("a cat", "("))
    End Sub

    <Fact>
    Public Sub ImagesZoomAndTurnGrey()
        Using source As New Bitmap(3, 1)
            source.SetPixel(0, 0, Color.Red)
            source.SetPixel(1, 0, Color.White)
            source.SetPixel(2, 0, Color.FromArgb(128, 0, 255, 0))
            ' Zoom can enlarge an image and does not keep its aspect ratio: 3x1 becomes 6x4.
            Assert.Equal(New Size(6, 4), ImageEffect.Zoom(source, New Size(6, 4)).Size)
            Dim grey As Bitmap = ImageEffect.Gray(source)
            ' Pure red gives 76 on every channel, which matches 0.299 × 255 = 76.2 rounded down.
            Assert.Equal(Color.FromArgb(255, 76, 76, 76), grey.GetPixel(0, 0))
            Assert.Equal(Color.FromArgb(255, 255, 255, 255), grey.GetPixel(1, 0))
            Dim green As Color = grey.GetPixel(2, 0)
            ' The half-transparent green keeps alpha 128, and its G and B equal R, so Gray
            ' preserves transparency.
            Assert.Equal(New Integer() {128, green.R, green.R}, New Integer() {green.A, green.G, green.B})
            ' Gray returns a new bitmap and leaves the source pixels unchanged.
            Assert.Equal(Color.Red.ToArgb(), source.GetPixel(0, 0).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub MissingFoldersAreCreated()
        ' A random folder under the temp path ensures that none of the folders below exist before
        ' the calls.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        FileManager.OpenFolder(Path.Combine(folder, "opened"))
        Assert.True(Directory.Exists(Path.Combine(folder, "opened")))
        ' Only the parent folder of the missing file is created; the file itself is not.
        FileManager.BrowseAndSeletedFile(Path.Combine(folder, "browsed", "missing.png"))
        Assert.True(Directory.Exists(Path.Combine(folder, "browsed")))
        Directory.Delete(folder, True)
    End Sub

End Class
