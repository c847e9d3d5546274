// Stand-in for the vendor's web services: the operations the program's proxies call, answered
// from what each call sends, the files folder and what earlier calls left in the data folder.
// Operation names are unique across the services, so one endpoint answers them all; each reply
// uses the namespace of the request.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace LocalServices
{
    public sealed partial class Server
    {
        const long UploadLimit = 20L * 1024 * 1024;

        sealed class Account { public string Email, PasswordHash, Serial, ContactId; }
        sealed class Session { public DateTime Expires; public byte[] Hash; public Account Account; }

        readonly Dictionary<string, Account> accounts = new Dictionary<string, Account>(StringComparer.OrdinalIgnoreCase);
        readonly Dictionary<Guid, Session> sessions = new Dictionary<Guid, Session>();
        readonly byte[] sessionKey = Guid.NewGuid().ToByteArray();

        string PlansFolder => Path.Combine(dataFolder, "secureplan", "plans");
        string AccountsFile => Path.Combine(dataFolder, "secureplan", "accounts.txt");

        object Invoke(string op, XElement call, XNamespace ns)
        {
            string A(string name) => (string)call.Element(ns + name);
            switch (op)
            {
                // Redirect
                case "GetUrl": return GetUrl(A("Url"), A("SerialNumber"));
                // Updates
                case "GetUpdate":
                case "GetUpdate2": return GetUpdate(ns, A("ProductId"), A("Version"));
                // Cdi
                case "LogSession": return LogSession(call, ns);
                // Samples
                case "GetLastSavedId": return SampleCatalogs(A("EditionIds")).Select(f => f.LastWriteTimeUtc.Ticks).DefaultIfEmpty().Max().ToString();
                case "GetSamplesXml": return GetSamplesXml(A("EditionIds"));
                case "GetDownloadUrl": return GetDownloadUrl(A("EditionId"), A("Filename"));
                // SecurePlan
                case "GetSession": return NewSession(ns);
                case "Login": return Login(ns, FindSession(call, ns), A("Email"), A("Password"));
                case "CreateAccount": return CreateAccount(ns, FindSession(call, ns), A("Email"), A("Password"), A("ConfirmPassword"), A("SerialNumber"), (bool?)call.Element(ns + "Agree") == true);
                case "CanUpload": return CanUpload(ns, FindSession(call, ns), call.Element(ns + "FileSizes")?.Elements().Sum(e => (long)e) ?? 0);
                case "Upload": return Upload(ns, FindSession(call, ns), A("Filename"), call.Element(ns + "Files")?.Elements() ?? Enumerable.Empty<XElement>());
                case "PlanExists": return Directory.Exists(Path.Combine(PlansFolder, LoggedIn(call, ns).ContactId, SafeName(A("Filename"))));
                case "ViewURL": return Url + "plans/" + LoggedIn(call, ns).ContactId + "/";
                // Activation: a licence server stand-in, which always refuses.
                case "Activate":
                    return new[] { new XElement(ns + "Success", false),
                        new XElement(ns + "Message", "Activation over the Internet is not available. Please activate by telephone."),
                        new XElement(ns + "PreviousActivations", 0) };
                // Registration
                case "Register":
                    Keep(Path.Combine(dataFolder, "registrations", Guid.NewGuid() + ".xml"), call);
                    return null;
                default: throw new ClientFault("Unknown operation: " + op);
            }
        }

        static string SafeName(string name) => Path.GetFileName(name ?? "");

        static void Keep(string path, XElement what)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            what.Save(path);
        }

        // Redirect: links listed in files/redirects.txt ("from<TAB>to", "#SerialNumber#" in "to" takes
        // the caller's serial) go to their target; any other link is answered with itself.
        string GetUrl(string url, string serial)
        {
            string table = Path.Combine(filesFolder, "redirects.txt");
            if (File.Exists(table))
                foreach (string[] row in File.ReadAllLines(table).Select(l => l.Split('\t')))
                    if (row.Length == 2 && string.Equals(row[0], url, StringComparison.OrdinalIgnoreCase))
                        return row[1].Replace("#SerialNumber#", Uri.EscapeDataString(serial ?? ""));
            return url;
        }

        // Updates: the highest files/updates/<ProductId>/<Version>/ holding a file is offered when it
        // is newer than the caller's version.
        XElement[] GetUpdate(XNamespace ns, string productId, string version)
        {
            var folder = new DirectoryInfo(Path.Combine(filesFolder, "updates", SafeName(productId)));
            var latest = !folder.Exists ? null : folder.GetDirectories()
                .Where(d => Version.TryParse(d.Name, out _) && d.GetFiles().Length > 0)
                .OrderByDescending(d => Version.Parse(d.Name)).FirstOrDefault();
            bool newer = latest != null && (!Version.TryParse(version, out Version current) || Version.Parse(latest.Name) > current);
            if (!newer)
                return new[] { new XElement(ns + "Available", false), new XElement(ns + "Version", latest?.Name ?? version) };
            FileInfo file = latest.GetFiles().OrderBy(f => f.Name).First();
            return new[] { new XElement(ns + "Available", true), new XElement(ns + "Version", latest.Name),
                new XElement(ns + "Url", Url + "files/updates/" + Uri.EscapeDataString(folder.Name) + "/" + Uri.EscapeDataString(latest.Name) + "/" + Uri.EscapeDataString(file.Name)),
                new XElement(ns + "Size", (int)Math.Min(file.Length, int.MaxValue)) };
        }

        // Cdi: each session is kept as sent, in data/cdi/<UserId>/<SessionId>.xml.
        object LogSession(XElement call, XNamespace ns)
        {
            if (!Guid.TryParse((string)call.Element(ns + "UserId"), out Guid user) ||
                !Guid.TryParse((string)call.Element(ns + "CdiSession")?.Element(ns + "SessionId"), out Guid session))
                throw new ClientFault("A session needs a UserId and a SessionId.");
            Keep(Path.Combine(dataFolder, "cdi", user.ToString(), session + ".xml"), call);
            return null;
        }

        // Samples: files/samples/<EditionId>/Samples.xml lists an edition's samples, which lie beside it.
        IEnumerable<FileInfo> SampleCatalogs(string editionIds) =>
            (editionIds ?? "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(id => new FileInfo(Path.Combine(filesFolder, "samples", SafeName(id.Trim()), "Samples.xml")))
                .Where(f => f.Exists);

        XElement GetSamplesXml(string editionIds)
        {
            XElement merged = null;
            foreach (FileInfo catalog in SampleCatalogs(editionIds))
            {
                XElement root = XElement.Load(catalog.FullName);
                if (merged == null) merged = root; else merged.Add(root.Elements());
            }
            return merged ?? throw new ClientFault("No samples are offered for " + editionIds + ".");
        }

        string GetDownloadUrl(string editionId, string filename)
        {
            string edition = SafeName(editionId), name = SafeName(filename);
            if (name.Length == 0 || !File.Exists(Path.Combine(filesFolder, "samples", edition, name)))
                throw new ClientFault("The sample " + filename + " is not available.");
            return Url + "files/samples/" + Uri.EscapeDataString(edition) + "/" + Uri.EscapeDataString(name);
        }

        // SecurePlan: accounts are kept in data/secureplan/accounts.txt, plans under data/secureplan/plans.
        void LoadAccounts()
        {
            if (!File.Exists(AccountsFile)) return;
            foreach (string[] f in File.ReadAllLines(AccountsFile).Select(l => l.Split('\t')).Where(f => f.Length == 4))
                accounts[f[0]] = new Account { Email = f[0], PasswordHash = f[1], Serial = f[2], ContactId = f[3] };
        }

        static string HashPassword(string email, string password) =>
            Convert.ToBase64String(SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes(email.ToLowerInvariant() + "\n" + password)));

        byte[] SessionHash(Guid id, DateTime expires) =>
            new HMACSHA1(sessionKey).ComputeHash(Encoding.UTF8.GetBytes(id + "|" + expires.Ticks));

        XElement[] Reply(XNamespace ns, bool success, string reason, Guid id = default(Guid), Session session = null)
        {
            var reply = new List<XElement> { new XElement(ns + "Success", success) };
            if (reason != null) reply.Add(new XElement(ns + "Reason", reason));
            if (session != null)
                reply.Add(new XElement(ns + "SecureSession",
                    new XElement(ns + "ID", id),
                    new XElement(ns + "Expires", XmlConvert.ToString(session.Expires, XmlDateTimeSerializationMode.Utc)),
                    new XElement(ns + "ExpirationHash", Convert.ToBase64String(session.Hash)),
                    session.Account == null ? null : new XElement(ns + "Contact_ID", session.Account.ContactId)));
            return reply.ToArray();
        }

        XElement[] NewSession(XNamespace ns)
        {
            Guid id = Guid.NewGuid();
            var session = new Session { Expires = DateTime.UtcNow.AddHours(2) };
            session.Hash = SessionHash(id, session.Expires);
            sessions[id] = session;
            return Reply(ns, true, null, id, session);
        }

        /// <summary>The session the call names, when this server gave it out and it has not expired.</summary>
        KeyValuePair<Guid, Session> FindSession(XElement call, XNamespace ns)
        {
            XElement sent = call.Element(ns + "Session");
            if (sent != null && Guid.TryParse((string)sent.Element(ns + "ID"), out Guid id) &&
                sessions.TryGetValue(id, out Session session) && session.Expires > DateTime.UtcNow &&
                (string)sent.Element(ns + "ExpirationHash") == Convert.ToBase64String(session.Hash))
                return new KeyValuePair<Guid, Session>(id, session);
            return default(KeyValuePair<Guid, Session>);
        }

        Account LoggedIn(XElement call, XNamespace ns) =>
            FindSession(call, ns).Value?.Account ?? throw new ClientFault("Your session has expired. Please log in again.");

        XElement[] Login(XNamespace ns, KeyValuePair<Guid, Session> s, string email, string password)
        {
            if (s.Value == null) return Reply(ns, false, "Your session has expired. Please try again.");
            if (email == null || !accounts.TryGetValue(email, out Account account) || account.PasswordHash != HashPassword(email, password ?? ""))
                return Reply(ns, false, "The e-mail address or password is not correct.");
            s.Value.Account = account;
            return Reply(ns, true, null, s.Key, s.Value);
        }

        XElement[] CreateAccount(XNamespace ns, KeyValuePair<Guid, Session> s, string email, string password, string confirm, string serial, bool agree)
        {
            if (s.Value == null) return Reply(ns, false, "Your session has expired. Please try again.");
            email = (email ?? "").Trim();
            if (email.IndexOf('@') < 1 || email.Any(char.IsWhiteSpace)) return Reply(ns, false, "Please enter a valid e-mail address.");
            if (string.IsNullOrEmpty(password)) return Reply(ns, false, "Please enter a password.");
            if (password != confirm) return Reply(ns, false, "The passwords do not match.");
            if (!agree) return Reply(ns, false, "You must agree to the terms of service.");
            if (accounts.ContainsKey(email)) return Reply(ns, false, "An account already exists for " + email + ".");
            var account = new Account { Email = email, PasswordHash = HashPassword(email, password), Serial = (serial ?? "").Replace("\t", ""), ContactId = Guid.NewGuid().ToString("N") };
            accounts[email] = account;
            Directory.CreateDirectory(Path.GetDirectoryName(AccountsFile));
            File.AppendAllText(AccountsFile, string.Join("\t", account.Email, account.PasswordHash, account.Serial, account.ContactId) + "\n");
            s.Value.Account = account;
            return Reply(ns, true, null, s.Key, s.Value);
        }

        XElement[] CanUpload(XNamespace ns, KeyValuePair<Guid, Session> s, long total)
        {
            if (s.Value?.Account == null) return Reply(ns, false, "Please log in first.");
            if (total > UploadLimit)
                return Reply(ns, false, string.Format("The plan is too large to upload ({0:0.0} MB; the limit is {1} MB).", total / 1048576.0, UploadLimit / 1048576));
            return Reply(ns, true, null, s.Key, s.Value);
        }

        XElement[] Upload(XNamespace ns, KeyValuePair<Guid, Session> s, string filename, IEnumerable<XElement> files)
        {
            if (s.Value?.Account == null) return Reply(ns, false, "Please log in first.");
            string name = SafeName(filename);
            if (name.Length == 0) return Reply(ns, false, "The plan has no file name.");
            string folder = Path.Combine(PlansFolder, s.Value.Account.ContactId, name);
            if (Directory.Exists(folder)) Directory.Delete(folder, true);
            Directory.CreateDirectory(folder);
            foreach (XElement file in files)
                File.WriteAllBytes(Path.Combine(folder, SafeName((string)file.Element(ns + "Key"))), Convert.FromBase64String((string)file.Element(ns + "Bytes") ?? ""));
            return Reply(ns, true, null, s.Key, s.Value);
        }
    }
}
