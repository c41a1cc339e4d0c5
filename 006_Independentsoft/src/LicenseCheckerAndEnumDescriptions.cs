using System;
using System.IO;
using Independentsoft.Email;
using Independentsoft.Email.Imap;

class LicenseChecker
{
    private static bool checkDisabled;
    private static bool skipFileCheck;

    private static readonly DateTime TargetDate = new DateTime(2016, 5, 5); // 5 May 2016
    private static readonly string MessageC = ResourceStringLoader.LookupString(22521);
    private static readonly string MessageE = ResourceStringLoader.LookupString(21541);
    private static readonly string MessageCreateFailed = ResourceStringLoader.LookupString(22381);

    static LicenseChecker()
    {
        checkDisabled = true;
        skipFileCheck = false;
    }

    internal static void ValidateTrial()
    {
        if (!LicenseChecker.checkDisabled)
        {
            if (DateTime.Now.CompareTo(LicenseChecker.TargetDate) > 0)
            {
                throw new System.ApplicationException(LicenseChecker.MessageE);
            }
            System.Console.WriteLine(LicenseChecker.MessageC);

            if (!LicenseChecker.skipFileCheck)
            {
                string text = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData);

                text += ResourceStringLoader.LookupString(22379);
                bool flag = false;
                flag = global::System.IO.File.Exists(text);
                if (flag == false)
                {
                    try
                    {
                        global::System.IO.File.Create(text);
                    }
                    catch
                    {

                        if ((DateTime.Now.Day < 8 && DateTime.Now.DayOfWeek == DayOfWeek.Tuesday) ||
                            (DateTime.Now.Day > 23 && DateTime.Now.DayOfWeek == DayOfWeek.Tuesday))
                        {
                            System.Console.Out.WriteLine(LicenseChecker.MessageCreateFailed);
                            System.Console.Error.WriteLine(LicenseChecker.MessageCreateFailed);
                            throw new global::System.ApplicationException(LicenseChecker.MessageCreateFailed);
                        }
                    }
                    // try .. catch
                }
                else
                {
                    DateTime dateTime = global::System.IO.File.GetCreationTime(text);
                    if (DateTime.Now.CompareTo(dateTime.AddMonths(1)) > 0)
                    {
                        System.Console.Out.WriteLine(LicenseChecker.MessageE);
                        System.Console.Error.WriteLine(LicenseChecker.MessageE);
                        throw new global::System.ApplicationException(LicenseChecker.MessageE);
                    }
                }

                // if file
            }

            // if toggle
        }
        // if classtype check
    }
}

class EnumDescriptions
{
    internal static string FolderStatusText(FolderStatusDataItem e)
    {
        switch (e)
        {
            case FolderStatusDataItem.Messages:
                return ResourceStringLoader.LookupString(22047);
            case FolderStatusDataItem.Recent:
                return ResourceStringLoader.LookupString(17476);
            case FolderStatusDataItem.NextUID:
                return ResourceStringLoader.LookupString(22036);
            case FolderStatusDataItem.ValidityUID:
                return ResourceStringLoader.LookupString(22060);
        }

        return ResourceStringLoader.LookupString(16913);
    }

    internal static string ErrorKindText(ErrorKind e)
    {
        switch (e)
        {
            case ErrorKind.None:
                return ResourceStringLoader.LookupString(22072);
            case ErrorKind.ConnectionClosed:
                return ResourceStringLoader.LookupString(22067);
            case ErrorKind.Unknown:
                return ResourceStringLoader.LookupString(22092);
            case ErrorKind.QuotaExceeded:
                return ResourceStringLoader.LookupString(22107);
            case ErrorKind.ServerBusy:
                return ResourceStringLoader.LookupString(22109);
            case ErrorKind.TryCreate:
                return ResourceStringLoader.LookupString(22103);
            case ErrorKind.FolderExists:
                return ResourceStringLoader.LookupString(22124);
            case ErrorKind.FolderReadOnly:
                return ResourceStringLoader.LookupString(22119);
            case ErrorKind.FolderNotFound:
                return ResourceStringLoader.LookupString(22142);
            case ErrorKind.ServerError:
                return ResourceStringLoader.LookupString(17633);
            case ErrorKind.Timeout:
                return ResourceStringLoader.LookupString(22134);
            case ErrorKind.NotSupported:
                return ResourceStringLoader.LookupString(22156);
            case ErrorKind.AuthenticationFailed:
                return ResourceStringLoader.LookupString(18658);
            case ErrorKind.AuthenticationRequired:
                return ResourceStringLoader.LookupString(22145);
            case ErrorKind.ParseError:
                return ResourceStringLoader.LookupString(22168);
            case ErrorKind.BadCommand:
                return ResourceStringLoader.LookupString(22173);
            case ErrorKind.InvalidState:
                return ResourceStringLoader.LookupString(22166);
            case ErrorKind.TlsRequired:
                return ResourceStringLoader.LookupString(22185);
            case ErrorKind.ConnectionFailed:
                return ResourceStringLoader.LookupString(22180);
            case ErrorKind.BadParameter:
                return ResourceStringLoader.LookupString(22207);
            case ErrorKind.PermissionDenied:
                return ResourceStringLoader.LookupString(22196);
            case ErrorKind.TooManyConnections:
                return ResourceStringLoader.LookupString(22223);
            case ErrorKind.MessageNotFound:
                return ResourceStringLoader.LookupString(22213);
            case ErrorKind.Unavailable:
                return ResourceStringLoader.LookupString(18401);
            case ErrorKind.InUse:
                return ResourceStringLoader.LookupString(22227);
            case ErrorKind.Expired:
                return ResourceStringLoader.LookupString(22228);
            case ErrorKind.MailboxFull:
                return ResourceStringLoader.LookupString(22249);
        }

        return "";
    }

    internal static string ResultCodeText(PopCommand e)
    {
        switch (e)
        {
            case PopCommand.TOP:
                return ResourceStringLoader.LookupString(22245);
            case PopCommand.QUIT:
                return ResourceStringLoader.LookupString(22270);
            case PopCommand.CAPA:
                return ResourceStringLoader.LookupString(22259);
            case PopCommand.LIST:
                return ResourceStringLoader.LookupString(22260);
            case PopCommand.APOP:
                return ResourceStringLoader.LookupString(22156);
            case PopCommand.DELE:
                return ResourceStringLoader.LookupString(22173);
            case PopCommand.PASS:
                return ResourceStringLoader.LookupString(22281);
            case PopCommand.STAT:
                return ResourceStringLoader.LookupString(22274);
            case PopCommand.NOOP:
                return ResourceStringLoader.LookupString(22279);
            case PopCommand.AUTH:
                return ResourceStringLoader.LookupString(22296);
            case PopCommand.RETR:
                return ResourceStringLoader.LookupString(22301);
            case PopCommand.UIDL:
                return ResourceStringLoader.LookupString(22294);
            case PopCommand.RSET:
                return ResourceStringLoader.LookupString(22314);
            case PopCommand.USER:
                return ResourceStringLoader.LookupString(22319);
        }

        return "";
    }

    internal static string AuthenticationText(AuthenticationType e)
    {
        switch (e)
        {
            case AuthenticationType.Plain:
                return ResourceStringLoader.LookupString(18658);
            case AuthenticationType.Login:
                return ResourceStringLoader.LookupString(18156);
            case AuthenticationType.CramMD5:
                return ResourceStringLoader.LookupString(18148);
            case AuthenticationType.Ntlm:
                return ResourceStringLoader.LookupString(18167);
            case AuthenticationType.Anonymous:
                return ResourceStringLoader.LookupString(22304);
        }

        return ResourceStringLoader.LookupString(22334);
    }

    internal static string RecordKindText(RecordKind e)
    {
        switch (e)
        {
            case RecordKind.Text:
                return ResourceStringLoader.LookupString(22323);
            case RecordKind.None:
                return ResourceStringLoader.LookupString(22324);
            case RecordKind.Mixed:
                return ResourceStringLoader.LookupString(22345);
            case RecordKind.Header:
                return ResourceStringLoader.LookupString(22338);
            case RecordKind.Alternative:
                return ResourceStringLoader.LookupString(22343);
            case RecordKind.Body:
                return ResourceStringLoader.LookupString(22360);
            case RecordKind.Signed:
                return ResourceStringLoader.LookupString(22173);
            case RecordKind.Encrypted:
                return ResourceStringLoader.LookupString(22274);
            case RecordKind.Attachment:
                return ResourceStringLoader.LookupString(22365);
            case RecordKind.Html:
                return ResourceStringLoader.LookupString(22279);
            case RecordKind.Related:
                return ResourceStringLoader.LookupString(22358);
            case RecordKind.Report:
                return ResourceStringLoader.LookupString(22270);
            case RecordKind.Digest:
                return ResourceStringLoader.LookupString(22207);
        }

        return "";
    }
}
