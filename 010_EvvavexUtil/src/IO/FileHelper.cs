using System;
using System.Diagnostics;
using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;

namespace Evvavex.Util.IO
{
    public static class FileHelper
    {
        /// <summary>
        /// Lets every user of the machine change the file, so that a file written by a service
        /// account can be replaced by the users' programs. On Windows it adds a Modify rule for
        /// Everyone to the file's ACL; on Unix it sets read and write for all (chmod a+rw).
        /// </summary>
        public static void GrantModifyPermissionToAllUsers(string arquivo)
        {
            if (Environment.OSVersion.Platform == PlatformID.Unix || Environment.OSVersion.Platform == PlatformID.MacOSX)
            {
                using (var processo = Process.Start(new ProcessStartInfo("chmod", "a+rw \"" + Path.GetFullPath(arquivo) + "\"") { UseShellExecute = false, CreateNoWindow = true }))
                    processo.WaitForExit();
                return;
            }

            var info = new FileInfo(arquivo);
            FileSecurity seguranca = info.GetAccessControl();
            seguranca.AddAccessRule(new FileSystemAccessRule(new SecurityIdentifier(WellKnownSidType.WorldSid, null), FileSystemRights.Modify, AccessControlType.Allow));
            info.SetAccessControl(seguranca);
        }
    }
}
