/*
 * Wraps file access: appending, loading and saving text and binary files, mapping a path to a
 * FileExtension, and reading a file's last write time.
 */
using System;
using GaltaLio.Models;

namespace GaltaLio.Services
{
    public interface IFileService
    {
        void Append(string filePath, string text);
        
        byte[] LoadBinaryFile(string path);

        string LoadTextFile(string path);

        void SaveTextFile(string path, string data);
        
        void SaveBinaryFile(string path, byte[] data);
        
        FileExtension GetExtensionFromPath(string path);

        DateTime GetLastWriteTime(string path);
    }
}
