''' <summary>
''' Klasse zum Anzeige von Tcp Verbindungen
''' </summary>
''' <remarks>nicht Verwendet (zu Test)</remarks>
Class mMyTcpListener
    ''' <summary>
    ''' The constructor does not return on its own. It accepts clients one after another until a
    ''' SocketException ends the loop, then waits for console input.
    ''' </summary>
    Public Sub New(localAddr As Net.IPAddress, port As Integer)
        Dim myListener As Net.Sockets.TcpListener = Nothing
        Try
            ' Set the listener on the local IP address 
            ' and specify the port. 
            myListener = New Net.Sockets.TcpListener(localAddr, port)
            myListener.Start()

            ' Buffer for reading data 
            Dim bytes(1024) As Byte
            Dim data As String = Nothing
            ' Enter the listening loop. 
            While True
                Console.Write("Waiting for a connection... ")

                ' Perform a blocking call to accept requests. 
                ' You could also user server.AcceptSocket() here. 
                Dim client As Net.Sockets.TcpClient = myListener.AcceptTcpClient()
                Console.WriteLine("Connected!")

                data = Nothing

                ' Get a stream object for reading and writing 
                Dim stream As Net.Sockets.NetworkStream = client.GetStream()

                Dim i As Integer

                ' Loop to receive all the data sent by the client. 
                Try
                    i = stream.Read(bytes, 0, bytes.Length)
                    ' Reads until the client closes the connection (Read returns 0). The received
                    ' bytes are discarded.
                    While i <> 0
                        i = stream.Read(bytes, 0, bytes.Length)
                    End While
                Finally
                    ' Shutdown and end connection 
                    client.Close()
                End Try
            End While

        Catch e As Net.Sockets.SocketException
            Console.WriteLine("SocketException: {0}", e)
        Finally
            ' Stop listening for new clients. 
            If myListener IsNot Nothing Then myListener.Stop()
        End Try

        ' Reached only after a SocketException. Other exceptions leave after Stop without this
        ' prompt.
        Console.WriteLine(vbCr + "Hit enter to continue....")
        Console.Read()
    End Sub
End Class
