// Stands in for the Independentsoft e-mail library's Mime.BodyPart (not served): one part of a
// message, a text body or an attachment.
namespace Independentsoft.Email.Mime
{
    public class BodyPart
    {
        internal readonly Attachment Attachment;

        public BodyPart()
        {
        }

        public BodyPart(Attachment attachment)
        {
            Attachment = attachment;
            ContentType = attachment.ContentType;
            ContentTransferEncoding = ContentTransferEncoding.Base64;
        }

        public ContentType ContentType { get; set; }

        public ContentTransferEncoding ContentTransferEncoding { get; set; }

        public string Body { get; set; }
    }
}
