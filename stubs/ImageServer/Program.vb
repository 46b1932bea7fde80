' Stands in for the new image server (the maker's, absent): the program that serves IPatDownload
' on this machine. Start:
'   MONO_IOMAP=all mono SIP.ImageServerInterface.exe <url> <cc,docno,kd,pages[,report,bib,abstract,claims,description,figures]> ...
' e.g. SIP.ImageServerInterface.exe http://127.0.0.1:8095/PatDownload EP,1000001,A1,5,0,1,0,2,3,4
' Each document argument makes that document available with its page count and the first page of
' its sections (0: none); it serves until the process is ended. The clients reach it through the
' option PatDownloadURL.
Namespace SIP.ImageServerInterface

    Module Program

        Sub Main(ByVal args() As String)
            If args.Length < 1 Then
                Console.WriteLine("usage: SIP.ImageServerInterface.exe <url> <cc,docno,kd,pages[,report,bib,abstract,claims,description,figures]> ...")
                Return
            End If
            Dim svr As PatDownloadServer = PatDownloadServer.Start(args(0))
            For i As Integer = 1 To args.Length - 1
                Dim p() As String = args(i).Split(","c)
                Dim sections As New List(Of Integer)
                For j As Integer = 4 To p.Length - 1
                    sections.Add(Integer.Parse(p(j)))
                Next
                svr.AddDocument(p(0), p(1), p(2), Integer.Parse(p(3)), sections.ToArray())
            Next
            Console.WriteLine("Image server stand-in listening at " & args(0))
            System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite)
        End Sub

    End Module

End Namespace
