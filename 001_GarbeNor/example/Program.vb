Imports System.Drawing
Imports System.IO
Imports GarbeNor

' Runs each helper of GarbeNor on a text, an image and an optional regex pattern.
Module Program
    Sub Main(ByVal args As String())
        ' Both the text and the image path are required; the regex pattern in args(2) is optional,
        ' so only two arguments are checked here.
        If args.Length < 2 Then
            Console.WriteLine("usage: mono GarbeNor.Example.exe <text> <image> [regex pattern]")
            Return
        End If
        Dim text As String = args(0)
        Dim encoded As String = Base64.Encoder(text)
        Console.WriteLine("Base64:     " & encoded & " -> " & Base64.Decoder(encoded))
        Console.WriteLine("md5:        " & Encrypt.md5(text))
        Console.WriteLine("Enc:        " & Encrypt.Enc(text))
        ' The text is encoded twice: once for display and once as the input to Decode, so the line
        ' shows a full round trip.
        Console.WriteLine("URL:        " & URL.Encode(text) & " -> " & URL.Decode(URL.Encode(text)))
        If args.Length > 2 Then
            Console.WriteLine("getString:    " & GarbeNor.Regex.getString(text, args(2)))
            Console.WriteLine("getArrayList: " & String.Join(" | ", GarbeNor.Regex.getArrayList(text, args(2)).ToArray()))
        End If

        ' Outputs are written beside the input image. GetFullPath runs first so that a bare name
        ' such as "photo.jpg" still yields a folder; the outputs are then "photo-gray.png" and
        ' "photo-half.png".
        Dim folder As String = Path.GetDirectoryName(Path.GetFullPath(args(1)))
        Dim name As String = Path.GetFileNameWithoutExtension(args(1))
        Dim greyPath As String = Path.Combine(folder, name & "-gray.png")
        Dim zoomPath As String = Path.Combine(folder, name & "-half.png")
        Using img As Image = Image.FromFile(args(1))
            ImageEffect.Gray(img).Save(greyPath, Imaging.ImageFormat.Png)
            ' Integer division rounds each side down, so a 5x3 image is zoomed to 2x1.
            ImageEffect.Zoom(img, New Size(img.Width \ 2, img.Height \ 2)).Save(zoomPath, Imaging.ImageFormat.Png)
        End Using
        Console.WriteLine("Wrote " & greyPath & " and " & zoomPath)
        ' This runs only after the grey image has been saved, so the path it gets exists.
        FileManager.BrowseAndSeletedFile(greyPath)
    End Sub
End Module
