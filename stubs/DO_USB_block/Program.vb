' Stand-in for the DO USB block tool, which Setup embeds, installs and starts; the real tool can't be had here.
Module Program
    Sub Main()
        Console.WriteLine("DO USB block stand-in: installed and started by Setup.")
    End Sub
End Module
