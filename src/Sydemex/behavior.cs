using System;
using System.IO;

namespace Sydemex
{
    /// <summary>
    /// The state that every wizard step shares through Program.behavior.
    /// </summary>
    public class behavior
    {
        public uint major, minor, figures, magicCode, magicCode32, magicCode64;
        public int numberOfKeys, hardware, programingTool, hisPurpose;
        public string userName, installDate, manufacture, productName, productKey, notes,
                      source, sourceVersion, personalDirectory, currentDirectory, outputDirectory,
                      fileName, destination, copySource, errMessage, elapsedTime;

        public behavior()
        {
            // The FZ DLL sources are read below the program's folder, and output goes below the
            // user's documents folder.
            currentDirectory = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\');
            personalDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);
            userName = Environment.UserName;
            installDate = File.GetLastWriteTime(typeof(behavior).Assembly.Location).ToShortDateString();
        }
    }
}
