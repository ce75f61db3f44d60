using System;
using System.IO;

namespace Sydemex
{
    /// <summary>
    /// Main's checks before the wizard opens.
    /// </summary>
    public class diagnosis
    {
        /// <summary>
        /// True when both FZ DLL sources that the wizard copies are there.
        /// </summary>
        public bool DiagnoseSystem()
        {
            return File.Exists(Program.behavior.currentDirectory + Properties.Resources.FZ_DLL_SOURCE32)
                && File.Exists(Program.behavior.currentDirectory + Properties.Resources.FZ_DLL_SOURCE64);
        }

        /// <summary>
        /// True when the key library answers with the version of the product keys that it makes;
        /// false when it is missing.
        /// </summary>
        public bool DiagnoseKey()
        {
            try
            {
                return kmt.kmtGetVersionOfKey() > 0;
            }
            catch (DllNotFoundException)
            {
                return false;
            }
        }
    }
}
