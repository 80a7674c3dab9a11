// Stand-in for the maker's update web service ProductUpdater (SOAP 1.1 document/literal,
// namespace http://tempuri.org/WSProductUpdater/Service1) and for its file downloads
// https://<host>/Download/<id>/<item>.zip. It serves only the web methods that ralvaRix (006) and
// RalvaRixRenew (007) call, with the proxy's own names, parameters and return types, and answers
// from a folder of files and the list of them (list.xml) that it reads at every call. Reports it
// is sent are appended to a log file. Contract and licence answers always refuse.
//
// Built with mono's mcs and started by start.sh here (called from stubs/start-standins.sh):
//   mono ProductUpdaterService.exe <files folder> <report log> <prefix> [<prefix> ...]
// e.g. prefixes http://updates.example:80/ and https://updates.example:443/ (the https
// certificate is read by HttpListener from $XDG_CONFIG_HOME/.mono/httplistener/443.cer/.pvk).
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Xml;
using System.Xml.Serialization;

namespace ProductUpdaterStandIn
{
    // The web methods. Each one has the signature of the proxy method of the same name
    // (006 com/fenbenex/updater/ProductUpdater*.vb); ref parameters travel both ways.
    public class ProductUpdater
    {
        const string Refusal = "Your contract {0} is not active for company {1} on this update server.";
        readonly FileList list;
        readonly string reportLog;

        public ProductUpdater(FileList list, string reportLog)
        {
            this.list = list;
            this.reportLog = reportLog;
        }

        // Contract status: a leading "Y" in sMsg is the refusal the client checks for
        // (Program.vb CheckForFiles, frmMain.4 GetLicenseNew); iRtn 0 says the call itself worked.
        public DataSet GetServerFileListwCheckEnhancedVersion3(string sContract, string sRelease, string sCompany, string sGuid, ref string sMsg, string sEnhancedFeedback, string sTitle, string sHostname, string sBuild, ref int iRtn)
        {
            sMsg = string.Format(Refusal, sContract, sCompany);
            iRtn = 0;
            return NoFiles();
        }

        // FrmAbout's contract info ("CONTRACTINFO"): refused the same way.
        public DataSet GetServerFileListwCheckEnhanced(string sContract, string sRelease, string sCompany, string sGuid, ref string sMsg, string sEnhancedFeedback)
        {
            sMsg = string.Format(Refusal, sContract, sCompany);
            return NoFiles();
        }

        public DataSet GetServerFileListFromBackup(string sContract, string sRelease, string sCompany, DateTime dBackupDate, ref string sMsg)
        {
            sMsg = string.Format(Refusal, sContract, sCompany);
            return NoFiles();
        }

        // frmBackupList shows the table and reads its "Date" column.
        public short ReturnBackupList(string sContract, ref DataTable dtList, ref string sRtnErr)
        {
            dtList = new DataTable("BackupList");
            dtList.Columns.Add("Date", typeof(DateTime));
            foreach (XmlElement b in list.Load().SelectNodes("/Files/Backup"))
                dtList.Rows.Add(FileList.ParseDate(b.GetAttribute("date")));
            dtList.AcceptChanges();
            sRtnErr = "";
            return 0;
        }

        // The bytes of the listed file whose itemcode (or item name) is sItem.
        public byte[] GetFile(string sContract, string sRelease, string sItem)
        {
            XmlElement f = list.Find("itemcode", sItem) ?? list.Find("item", sItem);
            if (f == null)
                throw new ApplicationException("Item " + sItem + " is not on the update server.");
            return list.Read(f);
        }

        // sItem names an updater role of the list ("Client Updater", "Client Updater Renew").
        // 0 and the file, or 1 and the reason in sRtnErr.
        public short GetUpdaterFile(string sContract, string sRelease, string sItem, ref string sMacVersion, ref byte[] Attachment, ref DateTime dAttachmentDateTime, ref string sRtnErr)
        {
            XmlElement f = list.Find("updater", sItem);
            if (f == null || !list.Has(f))
            {
                sRtnErr = "The update server has no " + sItem + ".";
                return 1;
            }
            sMacVersion = f.GetAttribute("itemver");
            Attachment = list.Read(f);
            dAttachmentDateTime = list.DateOf(f);
            sRtnErr = "";
            return 0;
        }

        // Licence: always refused. An empty licence table is what frmMain.3 GetLicense and
        // frmMain.4 GetLicenseNew check for ("Cannot locate license").
        public DataSet GetLicenseNew(string sContract)
        {
            DataSet ds = new DataSet("NewDataSet");
            DataTable t = ds.Tables.Add("License");
            t.Columns.Add("itemcode");
            t.Columns.Add("module");
            t.Columns.Add("quantity", typeof(int));
            t.Columns.Add("assortment");
            return ds;
        }

        // -1: "Cannot determine the License Type" (frmMain.4).
        public int GetLicenseType(string sContract)
        {
            return -1;
        }

        // Files are served straight from the folder, so no per-GUID download folder is kept.
        public object RemoveGuidFolder(string sGuid)
        {
            return true;
        }

        public short ReportError(string sCompany, string sContract, string sRelease, string sGuid, string sErrorReported, ref string sRtnErr)
        {
            return Report("ReportError", sCompany, sContract, sRelease, sGuid, "", "", "", sErrorReported, ref sRtnErr);
        }

        public short ReportToWorkflowEnhanced(string sCompany, string sContract, string sRelease, string sGuid, string sMessageReported, ref string sRtnErr, string sTitle, string sHostname, string sBuild)
        {
            return Report("ReportToWorkflowEnhanced", sCompany, sContract, sRelease, sGuid, sTitle, sHostname, sBuild, sMessageReported, ref sRtnErr);
        }

        public short ReportToWorkflowSurvey(string sCompany, string sContract, string sRelease, string sGuid, string sMessageReported, ref string sRtnErr, string sTitle, string sHostname, string sBuild, int iProductionServer)
        {
            return Report("ReportToWorkflowSurvey", sCompany, sContract, sRelease, sGuid, sTitle, sHostname, sBuild + " production=" + iProductionServer, sMessageReported, ref sRtnErr);
        }

        // Devices belong to the contract's licence, which is refused: none are registered.
        // frmMain.3 GetDevices reads DeviceName and DeviceID.
        public DataSet GetDevices(string sCompany, string scontract)
        {
            DataSet ds = new DataSet("NewDataSet");
            DataTable t = ds.Tables.Add("Devices");
            t.Columns.Add("DeviceName");
            t.Columns.Add("DeviceID");
            return ds;
        }

        // The updater (ralvaRix.exe) for 007 frmRenew and 006 frmMain.7 CheckUpdater.
        public DataSet CheckUpdater() { return UpdaterRows("Updater"); }
        public byte[] GetUpdater() { return UpdaterBytes("Updater"); }
        public DataSet CheckSAPHANAUpdater() { return UpdaterRows("Updater"); }
        // The renewer (RalvaRixRenew.exe) for 006 frmMain.7 CheckUpdaterRenew.
        public DataSet CheckSAPHANAUpdaterRenew() { return UpdaterRows("Updater Renew"); }
        public byte[] GetSAPHANAUpdaterRenew() { return UpdaterBytes("Updater Renew"); }

        // The listed files of one updater role that the folder holds, as attachmentfilename and
        // attachmentdatetime, the columns frmRenew and frmMain.7 read.
        DataSet UpdaterRows(string role)
        {
            DataSet ds = new DataSet("NewDataSet");
            DataTable t = ds.Tables.Add("Updater");
            t.Columns.Add("attachmentfilename");
            t.Columns.Add("attachmentdatetime", typeof(DateTime));
            foreach (XmlElement f in list.Load().SelectNodes("/Files/File"))
                if (string.Equals(f.GetAttribute("updater"), role, StringComparison.OrdinalIgnoreCase) && list.Has(f))
                    t.Rows.Add(f.GetAttribute("item"), list.DateOf(f));
            ds.AcceptChanges();
            return ds;
        }

        byte[] UpdaterBytes(string role)
        {
            XmlElement f = list.Find("updater", role);
            if (f == null)
                throw new ApplicationException("The update server has no " + role + ".");
            return list.Read(f);
        }

        static DataSet NoFiles()
        {
            DataSet ds = new DataSet("NewDataSet");
            ds.Tables.Add("Files");
            return ds;
        }

        short Report(string kind, string sCompany, string sContract, string sRelease, string sGuid, string sTitle, string sHostname, string sBuild, string sText, ref string sRtnErr)
        {
            string entry = string.Format(CultureInfo.InvariantCulture,
                "{0:yyyy-MM-dd HH:mm:ss} {1} company={2} contract={3} release={4} guid={5} title={6} host={7} build={8}{9}{10}{9}{9}",
                DateTime.Now, kind, sCompany, sContract, sRelease, sGuid, sTitle, sHostname, sBuild, Environment.NewLine, sText);
            lock (this)
                File.AppendAllText(reportLog, entry);
            sRtnErr = "";
            return 0;
        }
    }

    // The folder's list.xml: <Files><File item=".." itemcode=".." date=".." updater=".." .../>
    // <Backup date=".."/></Files>. A File's bytes are those of the folder's file named by its
    // "file" attribute, or by "item" when there is none.
    public class FileList
    {
        readonly string folder;

        public FileList(string folder)
        {
            this.folder = folder;
        }

        public XmlDocument Load()
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(Path.Combine(folder, "list.xml"));
            return doc;
        }

        public XmlElement Find(string attribute, string value)
        {
            foreach (XmlElement f in Load().SelectNodes("/Files/File"))
                if (value != null && string.Equals(f.GetAttribute(attribute).Trim(), value.Trim(), StringComparison.OrdinalIgnoreCase))
                    return f;
            return null;
        }

        public string PathOf(XmlElement f)
        {
            string name = f.HasAttribute("file") ? f.GetAttribute("file") : f.GetAttribute("item");
            return Path.Combine(folder, name);
        }

        // Whether the folder holds the file (a link to a file not built yet counts as absent).
        public bool Has(XmlElement f)
        {
            try
            {
                using (File.OpenRead(PathOf(f)))
                    return true;
            }
            catch (IOException)
            {
                return false;
            }
        }

        public byte[] Read(XmlElement f)
        {
            if (!Has(f))
                throw new ApplicationException(f.GetAttribute("item") + " is listed but not in the update server's folder.");
            return File.ReadAllBytes(PathOf(f));
        }

        // The list's date, or else the file's own time, to the second.
        public DateTime DateOf(XmlElement f)
        {
            if (f.HasAttribute("date"))
                return ParseDate(f.GetAttribute("date"));
            DateTime t = File.GetLastWriteTime(PathOf(f));
            return new DateTime(t.Year, t.Month, t.Day, t.Hour, t.Minute, t.Second);
        }

        public static DateTime ParseDate(string s)
        {
            return DateTime.ParseExact(s, new[] { "yyyy-MM-dd'T'HH:mm:ss", "yyyy-MM-dd" }, CultureInfo.InvariantCulture, DateTimeStyles.None);
        }

        // The file for /Download/<any id>/<item>.zip: the listed file whose item is <item>.
        public string DownloadPath(string urlPath)
        {
            string name = Uri.UnescapeDataString(urlPath.Substring(urlPath.LastIndexOf('/') + 1));
            if (name.EndsWith(".zip", StringComparison.OrdinalIgnoreCase))
                name = name.Substring(0, name.Length - 4);
            XmlElement f = Find("item", name);
            return f == null || !Has(f) ? null : PathOf(f);
        }
    }

    // Speaks SOAP 1.1 document/literal wrapped the way SoapHttpClientProtocol does: the request
    // element is named after the method and holds its in and ref parameters; the response
    // element <Method>Response holds <Method>Result and then the ref parameters, in order.
    public static class Program
    {
        const string Ns = "http://tempuri.org/WSProductUpdater/Service1";
        const string SoapNs = "http://schemas.xmlsoap.org/soap/envelope/";
        static ProductUpdater service;
        static FileList files;
        static readonly Dictionary<string, XmlSerializer[]> serializerCache = new Dictionary<string, XmlSerializer[]>();

        public static void Main(string[] args)
        {
            files = new FileList(Path.GetFullPath(args[0]));
            service = new ProductUpdater(files, Path.GetFullPath(args[1]));
            HttpListener listener = new HttpListener();
            for (int i = 2; i < args.Length; i++)
                listener.Prefixes.Add(args[i]);
            listener.Start();
            Console.WriteLine("ProductUpdater stand-in listening on " + string.Join(" ", args, 2, args.Length - 2));
            while (true)
            {
                HttpListenerContext ctx = listener.GetContext();
                ThreadPool.QueueUserWorkItem(delegate { Handle(ctx); });
            }
        }

        static void Handle(HttpListenerContext ctx)
        {
            try
            {
                string path = ctx.Request.Url.AbsolutePath;
                if (ctx.Request.HttpMethod == "POST" && path.EndsWith(".asmx", StringComparison.OrdinalIgnoreCase))
                    Soap(ctx);
                else if (ctx.Request.HttpMethod == "GET" && path.StartsWith("/Download/", StringComparison.OrdinalIgnoreCase))
                    Download(ctx, path);
                else
                    ctx.Response.StatusCode = 404;
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
                try { ctx.Response.StatusCode = 500; } catch { }
            }
            finally
            {
                try { ctx.Response.Close(); } catch { }
            }
        }

        static void Download(HttpListenerContext ctx, string path)
        {
            string file = files.DownloadPath(path);
            if (file == null)
            {
                ctx.Response.StatusCode = 404;
                return;
            }
            byte[] data = File.ReadAllBytes(file);
            ctx.Response.ContentType = "application/x-zip-compressed";
            ctx.Response.ContentLength64 = data.Length;
            ctx.Response.OutputStream.Write(data, 0, data.Length);
        }

        static void Soap(HttpListenerContext ctx)
        {
            XmlReader reader = XmlReader.Create(ctx.Request.InputStream, new XmlReaderSettings { IgnoreWhitespace = true });
            reader.MoveToContent();
            reader.ReadStartElement("Envelope", SoapNs);
            reader.MoveToContent();
            if (reader.LocalName == "Header" && reader.NamespaceURI == SoapNs)
            {
                reader.Skip();
                reader.MoveToContent();
            }
            reader.ReadStartElement("Body", SoapNs);
            reader.MoveToContent();
            string name = reader.LocalName;
            MethodInfo method = reader.NamespaceURI == Ns ? typeof(ProductUpdater).GetMethod(name) : null;
            if (method == null || method.DeclaringType != typeof(ProductUpdater))
            {
                Fault(ctx, "soap:Client", "Server did not recognize the value of HTTP Header SOAPAction: " + ctx.Request.Headers["SOAPAction"] + ".");
                return;
            }

            ParameterInfo[] ps = method.GetParameters();
            XmlSerializer[] serializers = Serializers(method);
            object[] args = (object[])serializers[0].Deserialize(reader);
            object result;
            try
            {
                result = method.Invoke(service, args);
            }
            catch (TargetInvocationException ex)
            {
                Fault(ctx, "soap:Server", "Server was unable to process request. ---> " + ex.InnerException.Message);
                return;
            }

            List<object> outValues = new List<object>();
            if (method.ReturnType != typeof(void))
                outValues.Add(result);
            for (int i = 0; i < ps.Length; i++)
                if (ps[i].ParameterType.IsByRef)
                    outValues.Add(args[i]);

            Respond(ctx, 200, delegate (XmlWriter w) { serializers[1].Serialize(w, outValues.ToArray()); });
        }

        // The request and the response serializer of a web method, made once.
        static XmlSerializer[] Serializers(MethodInfo method)
        {
            lock (serializerCache)
            {
                XmlSerializer[] serializers;
                if (serializerCache.TryGetValue(method.Name, out serializers))
                    return serializers;
                List<XmlReflectionMember> inMembers = new List<XmlReflectionMember>();
                List<XmlReflectionMember> outMembers = new List<XmlReflectionMember>();
                if (method.ReturnType != typeof(void))
                    outMembers.Add(Member(method.Name + "Result", method.ReturnType));
                foreach (ParameterInfo p in method.GetParameters())
                {
                    Type t = p.ParameterType.IsByRef ? p.ParameterType.GetElementType() : p.ParameterType;
                    inMembers.Add(Member(p.Name, t));
                    if (p.ParameterType.IsByRef)
                        outMembers.Add(Member(p.Name, t));
                }
                XmlReflectionImporter importer = new XmlReflectionImporter();
                XmlMembersMapping inMap = importer.ImportMembersMapping(method.Name, Ns, inMembers.ToArray(), true);
                XmlMembersMapping outMap = importer.ImportMembersMapping(method.Name + "Response", Ns, outMembers.ToArray(), true);
                serializers = XmlSerializer.FromMappings(new XmlMapping[] { inMap, outMap });
                serializerCache[method.Name] = serializers;
                return serializers;
            }
        }

        static XmlReflectionMember Member(string name, Type type)
        {
            XmlReflectionMember m = new XmlReflectionMember();
            m.MemberName = name;
            m.MemberType = type;
            return m;
        }

        static void Fault(HttpListenerContext ctx, string code, string text)
        {
            Respond(ctx, 500, delegate (XmlWriter w)
            {
                w.WriteStartElement("soap", "Fault", SoapNs);
                w.WriteElementString("faultcode", code);
                w.WriteElementString("faultstring", text);
                w.WriteElementString("detail", "");
                w.WriteEndElement();
            });
        }

        static void Respond(HttpListenerContext ctx, int status, Action<XmlWriter> body)
        {
            MemoryStream ms = new MemoryStream();
            using (XmlWriter w = XmlWriter.Create(ms, new XmlWriterSettings { Encoding = new UTF8Encoding(false) }))
            {
                w.WriteStartDocument();
                w.WriteStartElement("soap", "Envelope", SoapNs);
                w.WriteAttributeString("xmlns", "xsi", null, "http://www.w3.org/2001/XMLSchema-instance");
                w.WriteAttributeString("xmlns", "xsd", null, "http://www.w3.org/2001/XMLSchema");
                w.WriteStartElement("soap", "Body", SoapNs);
                body(w);
                w.WriteEndElement();
                w.WriteEndElement();
            }
            ctx.Response.StatusCode = status;
            ctx.Response.ContentType = "text/xml; charset=utf-8";
            ctx.Response.ContentLength64 = ms.Length;
            ctx.Response.OutputStream.Write(ms.GetBuffer(), 0, (int)ms.Length);
        }
    }
}
