using System.IO;

namespace BELREVEX.Sanktionslisten.Core.Tools
{
    public static class FileTools
    {
        /// <summary>
        /// Empties the folder, or creates it when it is missing.
        /// </summary>
        public static void ClearDirectory(string path)
        {
            var dir = Directory.CreateDirectory(path);
            foreach (var file in dir.GetFiles()) file.Delete();
            foreach (var sub in dir.GetDirectories()) sub.Delete(true);
        }
    }
}
