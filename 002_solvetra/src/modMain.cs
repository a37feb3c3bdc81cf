using System;
using System.IO;
using System.Diagnostics;

namespace solvetra
{
    /// <summary>
    /// Entry point that compacts ci-archive.mdb in the program's own folder, keeping one backup of
    /// the previous compacted copy and one of the original.
    /// </summary>
    internal sealed class modMain
{
    [STAThread]
    public static void Main()
    {
        string strCurrentDirectory;
        string strFilenameIn;
        string strFilenameOut;
        string strFilenameOutBackup;
        Type objectType;
        dynamic objActiveXObject;
        string strFilenameBackup;

        // The COM object is created from its CLSID and held as dynamic, so CompactDatabase is
        // resolved only at run time. Where no COM class answers for the CLSID (no COM here), the
        // JRO stand-in is created instead.
        objectType = Type.GetTypeFromCLSID(new Guid("DE88C160-FF2C-11D1-BB6F-00C04FAE22DA"));
        objectType ??= typeof(JRO.JetEngine);
        objActiveXObject = Activator.CreateInstance(objectType);
        //'Database to be Compacted and Repaired
        //'Path of Source Database including FileName
            strCurrentDirectory = Path.GetDirectoryName(Process.GetCurrentProcess().MainModule.FileName);

            // GetDirectoryName already ends in a separator for a root folder, so one is added only
            // when absent, to keep the file names below joined correctly.
            if (!strCurrentDirectory.EndsWith(Path.DirectorySeparatorChar))
            {
                strCurrentDirectory += Path.DirectorySeparatorChar;
            }
            
            strFilenameIn  = strCurrentDirectory + "ci-archive.mdb";

            //'Backup of the previous Compressed Repaired Database
            strFilenameOutBackup = strCurrentDirectory + "compbak_ci-archive.mdb";

            //'Compressed Repaired Database Target Destination
            strFilenameOut = strCurrentDirectory + "comp_ci-archive.mdb";

            //'Path of Target Database Backup including FileName
            strFilenameBackup = strCurrentDirectory + "backup_ci-archive.mdb";

            //'Delete Existing Compressed Repaired Database Target Destination
            if (File.Exists(strFilenameOut))
            //Getting the file
            {

                Console.WriteLine(string.Format("Compressed File EXIST: {0}", strFilenameOut));

                // File.Move throws if its destination exists, so the old compacted backup has to
                // go before the move below.
                if (File.Exists(strFilenameOutBackup))
                //Getting the file
                {
                    Console.WriteLine(string.Format("Compressed Backup File EXIST: {0}", strFilenameOutBackup));

                //Delete the file
                File.Delete(strFilenameOutBackup);
                
                Console.WriteLine(string.Format("Compressed Backup File DELETED: {0}", strFilenameOutBackup));

                }

                //Move the file
                File.Move(strFilenameOut, strFilenameOutBackup);
                Console.WriteLine(string.Format("File MOVE: {0} to {1}", strFilenameOut, strFilenameOutBackup));

                //'lets delete the compressed file if it still exist!
                //'it should not, since it has been backed up (Moved to '"compbak_ci-archive.mdb"' !
                File.Delete(strFilenameOut);
                Console.WriteLine(string.Format("File DELETED: {0}", strFilenameOut));
            }
            
            // Compaction runs before any rename, so if it throws, the source database and existing
            // backups keep their names.
            try
            {

                //'Compact and Repair Access Database (MDB).
                Console.WriteLine("--------------------------------------------------------------------------");
                Console.WriteLine(string.Format("Compact Database Source: {0}", strFilenameIn));
                Console.WriteLine(string.Format("Database Target: {0}", strFilenameOut));
                Console.WriteLine("--------------------------------------------------------------------------");

                string strArgs;
                strArgs = "Provider=Microsoft.Jet.OLEDB.4.0;" +
                        "Jet OLEDB:Database Password=DATABASE_PASSWORD;" +
                        "Data Source=" + strFilenameIn;

                    // CompactDatabase writes to a target that must not already exist, which is why
                    // the earlier block clears comp_ci-archive.mdb first. Engine Type=5 sets the
                    // file format of the compacted copy.
                    objActiveXObject.CompactDatabase(strArgs, "Provider=Microsoft.Jet.OLEDB.4.0;" + "Data Source=" + strFilenameOut + ";" + "Jet OLEDB:Database Password=DATABASE_PASSWORD;" + "Jet OLEDB:Engine Type=5");
                Console.WriteLine("Finished Compacting Database!");


                //'Delete Existing Target Backup Database
                if (File.Exists(strFilenameBackup))
                {
                    // This is cleared for the same reason: the move below cannot overwrite an
                    // existing file.
                    Console.WriteLine(string.Format("Backup File EXIST: {0}", strFilenameBackup));

                //Delete the file
                File.Delete(strFilenameBackup);
                    Console.WriteLine(string.Format("Backup File DELETED: {0}", strFilenameBackup));

                }

                //'The Source is moved to become the Backup
                File.Move(strFilenameIn, strFilenameBackup);
                // The source is moved out before the compacted copy is moved in, because that path
                // has to be free.
                Console.WriteLine(string.Format("File MOVE: {0} to {1}", strFilenameIn, strFilenameBackup));

                //'Makes the Target the new Database and Source becomes the Backup
                //'Finally the file sits where the Source database initially was.
                File.Move(strFilenameOut, strFilenameIn);
                Console.WriteLine(string.Format("File MOVE: {0} to {1}", strFilenameOut, strFilenameIn));

                // The pause keeps the console output readable before the process exits, but only
                // on success.
                System.Threading.Thread.Sleep(3000);
                        
                    } catch (Exception ex) 
            {
                Console.WriteLine("---ERROR---ERROR---ERROR---ERROR---ERROR---ERROR---ERROR---ERROR---ERROR--");

                    Console.WriteLine(string.Format("ERROR: {0} ", ex.ToString()));
                    // A failed compaction ends with exit code 1, so a scheduler or caller sees it.
                    Environment.ExitCode = 1;
                    }
                }
    }
}
