' Stand-in for the batch image converter, the host that loads the format plug-ins (it is not
' rebuilt): registers itself where the shell entry looks for it, takes the shell entry's -f list,
' opens each file with the plug-in formats and, with -t, saves it as another format.
'
'   Converter -register
'   Converter -f <list> [-t <extension> [-o <folder>] [-options]]
Imports Microsoft.Win32

Module Program

    Function Main(ByVal args As String()) As Integer
        If args.Length = 1 AndAlso args(0) = "-register" Then
            Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\BIPC\Paths")
                key.SetValue("BIP", Assembly.GetExecutingAssembly().Location)
            End Using
            Console.WriteLine("Registered {0}", Assembly.GetExecutingAssembly().Location)
            Return 0
        End If

        Dim list As String = Nothing, extension As String = Nothing, folder As String = Nothing
        Dim showOptions As Boolean = False
        For i As Integer = 0 To args.Length - 1
            Select Case args(i)
                Case "-f" : i += 1 : list = args(i)
                Case "-t" : i += 1 : extension = args(i).TrimStart("."c)
                Case "-o" : i += 1 : folder = args(i)
                Case "-options" : showOptions = True
            End Select
        Next
        If list Is Nothing Then
            Console.Error.WriteLine("usage: Converter -register | -f <list> [-t <extension> [-o <folder>] [-options]]")
            Return 2
        End If

        Dim formats As List(Of IFormat) = LoadFormats()
        Dim encoder As IEncoder = Nothing
        If extension IsNot Nothing Then
            encoder = formats.OfType(Of IEncoder)().FirstOrDefault(Function(f) Matches(f, "x." & extension))
            If encoder Is Nothing Then
                Console.Error.WriteLine("No format saves .{0}", extension)
                Return 1
            End If
            If showOptions AndAlso encoder.HasOptions Then ShowOptionsPage(encoder)
        End If

        For Each file As String In IO.File.ReadAllLines(list, Text.Encoding.UTF32).Where(Function(line) line <> "")
            Dim decoder As IDecoder = formats.OfType(Of IDecoder)().FirstOrDefault(Function(f) Matches(DirectCast(f, IFormat), file))
            If decoder Is Nothing Then
                Console.WriteLine("{0}: no format opens it", file)
                Continue For
            End If
            Dim picture As Image
            Dim size As Size
            Try
                picture = decoder.Decode(file)
                If picture IsNot Nothing Then size = picture.Size
            Catch ex As Exception
                Console.WriteLine("{0}: Decode failed ({1})", file, ex.Message)
                Continue For
            End Try
            If picture Is Nothing Then
                Console.WriteLine("{0}: Decode failed (Nothing)", file)
                Continue For
            End If
            Console.WriteLine("{0}: {1} {2}x{3}", file, DirectCast(decoder, IFormat).Name, size.Width, size.Height)
            If encoder IsNot Nothing Then
                Dim target As String = Path.Combine(If(folder, Path.GetDirectoryName(file)), Path.GetFileNameWithoutExtension(file) & "." & extension)
                Console.WriteLine("  -> {0}: {1} Encode returned {2}", target, encoder.Name, encoder.Encode(target, picture))
            End If
        Next
        Return 0
    End Function

    ''' <summary>An instance of each public class that implements IFormat in the assemblies beside the converter.</summary>
    Private Function LoadFormats() As List(Of IFormat)
        Dim here As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Dim formats As New List(Of IFormat)
        For Each file As String In Directory.GetFiles(here, "*.dll").OrderBy(Function(f) f)
            Dim types As Type()
            Try
                types = Assembly.LoadFrom(file).GetExportedTypes()
            Catch
                Continue For
            End Try
            For Each type As Type In types.OrderBy(Function(t) t.FullName)
                If type.IsClass AndAlso Not type.IsAbstract AndAlso GetType(IFormat).IsAssignableFrom(type) Then
                    formats.Add(DirectCast(Activator.CreateInstance(type), IFormat))
                End If
            Next
        Next
        Return formats
    End Function

    ''' <summary>Whether one of the format's patterns, such as "*.jpg", matches the file's name.</summary>
    Private Function Matches(ByVal format As IFormat, ByVal file As String) As Boolean
        Dim name As String = Path.GetFileName(file).ToLowerInvariant()
        Return format.Extensions.Split(";"c).Any(Function(pattern) pattern.Trim() <> "" AndAlso name Like pattern.Trim().ToLowerInvariant())
    End Function

    ''' <summary>Shows the encoder's options page in a dialog until the user presses OK.</summary>
    Private Sub ShowOptionsPage(ByVal encoder As IEncoder)
        Using dialog As New Form()
            Dim page As UserControl = encoder.EncoderOptionsPage
            Dim ok As New Button() With {.Text = "OK", .DialogResult = DialogResult.OK, .Top = page.Height + 8, .Left = 8}
            dialog.Text = encoder.Name & " Options"
            dialog.AutoSize = True
            dialog.AutoSizeMode = AutoSizeMode.GrowAndShrink
            dialog.FormBorderStyle = FormBorderStyle.FixedDialog
            dialog.AcceptButton = ok
            dialog.Controls.Add(page)
            dialog.Controls.Add(ok)
            dialog.ShowDialog()
            dialog.Controls.Remove(page)
        End Using
    End Sub

End Module
