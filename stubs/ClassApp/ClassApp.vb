' Stand-in for a classroom application that the portal serves: it records the argument it was
' started with (the authentication code) in started.txt beside itself and on its output, and shows
' it in a window until that is closed.
Module ClassApp
    Sub Main(ByVal args() As String)
        Dim text As String = "Started with: " & String.Join(" ", args)
        IO.File.WriteAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "started.txt"), String.Join(" ", args))
        Console.WriteLine(text)
        Application.Run(New Form With {.Text = text})
    End Sub
End Module
