// Stands in for the Independentsoft e-mail library's Mime.Attachment (not served): a file's bytes
// with its name and content type.
using System.IO;

namespace Independentsoft.Email.Mime
{
    public class Attachment
    {
        private readonly string fileName;
        internal readonly byte[] Data;

        public Attachment(string path)
        {
            fileName = System.IO.Path.GetFileName(path);
            Data = File.ReadAllBytes(path);
        }

        internal Attachment(string fileName, byte[] data, ContentType contentType)
        {
            this.fileName = fileName;
            Data = data;
            ContentType = contentType;
        }

        public ContentType ContentType { get; set; } = new ContentType("application", "octet-stream");

        public string GetFileName()
        {
            return fileName;
        }

        public void Save(string path)
        {
            File.WriteAllBytes(path, Data);
        }
    }
}
