// Stand-in for the book previewer that the add-in starts on the saved document: prints the
// document's path and how many paragraphs it holds (one a line in the Word stand-in's text form,
// less its template and property lines), then exits.
using System;
using System.IO;
using System.Linq;

static class KindlePreviewer
{
    static int Main(string[] args)
    {
        int paragraphs = File.ReadAllLines(args[0]).Count(l => !l.StartsWith("template|") && !l.StartsWith("property|"));
        Console.WriteLine("previewing " + Path.GetFullPath(args[0]) + ": " + paragraphs + " paragraphs");
        return 0;
    }
}
