' Stand-in for the analytics event listener: the console program that runs it until stopped.
Module Program
    Sub Main(args As String())
        Dim port = 8080, login = "analyst", password = "s3cret", secureFields = "", folder = "received"
        For i = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--login" : login = args(i + 1)
                Case "--password" : password = args(i + 1)
                Case "--secure-fields" : secureFields = args(i + 1)
                Case "--folder" : folder = args(i + 1)
                Case Else : Throw New ArgumentException("Unknown option " & args(i))
            End Select
        Next
        Dim fields = secureFields.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
        Using host = Listener.Start(port, login, password, fields, Path.GetFullPath(folder))
            Console.WriteLine("Listening on http://127.0.0.1:{0}/{1}, writing to {2}", port, Listener.ServicePath, Path.GetFullPath(folder))
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Using
    End Sub
End Module
