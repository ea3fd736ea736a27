// Stand-in for the vendor's client-portal web API (a server not to be had). It serves, on
// 127.0.0.1 only, the routes the portal client calls under /api and keeps in memory what it is sent
// (firms, clients, users and their links, document categories, documents with their files, invoices
// with their PDFs, payment applications, saved payment methods, questionnaires), so later calls
// answer from what earlier calls stored. A firm signs in with its API key and account number and
// gets a bearer token that lapses after TokenLifetime. Files are handed out at /files/<key>.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using Loopback;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using PortalServiceModel.ViewModels;

namespace PortalApi
{
    /// <summary>What the portal holds for one firm.</summary>
    public class Firm
    {
        public string APIKey;
        public FirmDTO Info;
        public List<UpdateTaxEntityDTO> TaxEntities = new List<UpdateTaxEntityDTO>();
        public List<UserDTO> Users = new List<UserDTO>();
        public List<TaxEntityUserDTO> TaxEntityUsers = new List<TaxEntityUserDTO>();
        public List<DocumentCategoryDTO> DocumentCategories = new List<DocumentCategoryDTO>();
        public List<DocumentDTO> Documents = new List<DocumentDTO>();
        public List<PortalInvoice> Invoices = new List<PortalInvoice>();
        public List<PaymentApplicationDTO> PaymentApplications = new List<PaymentApplicationDTO>();
        public List<APXPaymentMethodDTO> PaymentMethods = new List<APXPaymentMethodDTO>();
    }

    /// <summary>An invoice with its PDF.</summary>
    public class PortalInvoice
    {
        public UpdateInvoiceDTO Details;
        public string PDFName;
        public byte[] PDF;
    }

    public class PortalServer : LoopbackHttpServer
    {
        private readonly object sync = new object();
        private readonly Dictionary<string, Tuple<Firm, DateTime>> tokens = new Dictionary<string, Tuple<Firm, DateTime>>();
        private readonly Dictionary<string, byte[]> files = new Dictionary<string, byte[]>();
        // IDs start at a random point, so records a client's database kept from an earlier run do
        // not meet the IDs of this one.
        private int lastID = Math.Abs(Guid.NewGuid().GetHashCode() % 1000000) * 1000;

        public PortalServer(int port) : base(port)
        {
        }

        public TimeSpan TokenLifetime { get; set; } = TimeSpan.FromHours(1);

        public List<Firm> Firms { get; } = new List<Firm>();

        private class Reply
        {
            public HttpStatusCode Status;
            public byte[] Body;
            public string ContentType = "application/json";

            public static Reply Json(object value) => new Reply { Status = HttpStatusCode.OK, Body = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(value)) };
            public static Reply Text(HttpStatusCode status, string text) => new Reply { Status = status, Body = Encoding.UTF8.GetBytes(text), ContentType = "text/plain" };
            public static readonly Reply NoContent = new Reply { Status = HttpStatusCode.NoContent };
            public static readonly Reply NotFound = new Reply { Status = HttpStatusCode.NotFound };
        }

        /// <summary>The body of one request: JSON, or multipart form data (a "model" field of JSON and a file).</summary>
        private class Request
        {
            public HttpListenerRequest Http;
            public string Json;
            public string FileName;
            public byte[] File;

            public T Body<T>() => JsonConvert.DeserializeObject<T>(Json);
            public string Query(string name) => Http.QueryString[name];
            public int QueryID(string name) => int.Parse(Http.QueryString[name]);
        }

        protected override void Serve(HttpListenerContext context)
        {
            Reply reply;
            try
            {
                var request = Read(context.Request);
                string path = context.Request.Url.AbsolutePath.TrimEnd('/').ToLowerInvariant();
                lock (sync)
                {
                    reply = path.StartsWith("/files/") ? GetFile(path.Substring(7))
                        : path.StartsWith("/api/") ? Route(context.Request.HttpMethod, path.Substring(4), request)
                        : Reply.NotFound;
                }
            }
            catch (Exception e)
            {
                reply = Reply.Text(HttpStatusCode.BadRequest, e.Message);
            }
            context.Response.StatusCode = (int)reply.Status;
            if (reply.Body != null)
            {
                context.Response.ContentType = reply.ContentType;
                context.Response.ContentLength64 = reply.Body.Length;
                context.Response.OutputStream.Write(reply.Body, 0, reply.Body.Length);
            }
            context.Response.Close();
        }

        private static Request Read(HttpListenerRequest http)
        {
            var request = new Request { Http = http };
            byte[] body;
            using (var memory = new MemoryStream())
            {
                http.InputStream.CopyTo(memory);
                body = memory.ToArray();
            }
            var boundary = Regex.Match(http.ContentType ?? "", "multipart/form-data;.*boundary=\"?([^\";]+)");
            if (!boundary.Success)
            {
                request.Json = Encoding.UTF8.GetString(body);
                return request;
            }
            // Latin-1 keeps every byte as one character, so the parts can be cut as text and the file given back byte for byte.
            var latin1 = Encoding.GetEncoding("ISO-8859-1");
            foreach (string part in latin1.GetString(body).Split(new[] { "--" + boundary.Groups[1].Value }, StringSplitOptions.None))
            {
                int headerEnd = part.IndexOf("\r\n\r\n", StringComparison.Ordinal);
                if (headerEnd < 0)
                    continue;
                string headers = part.Substring(0, headerEnd);
                string content = part.Substring(headerEnd + 4);
                if (content.EndsWith("\r\n"))
                    content = content.Substring(0, content.Length - 2);
                var fileName = Regex.Match(headers, "filename=\"([^\"]*)\"");
                if (fileName.Success)
                {
                    request.FileName = fileName.Groups[1].Value;
                    request.File = latin1.GetBytes(content);
                }
                else if (Regex.IsMatch(headers, "name=\"model\""))
                {
                    request.Json = Encoding.UTF8.GetString(latin1.GetBytes(content));
                }
            }
            return request;
        }

        private Reply GetFile(string key)
        {
            return files.TryGetValue(key, out var content)
                ? new Reply { Status = HttpStatusCode.OK, Body = content, ContentType = "application/octet-stream" }
                : Reply.NotFound;
        }

        private string StoreFile(byte[] content, string key = null)
        {
            key = key ?? Guid.NewGuid().ToString("N");
            files[key] = content;
            return Address + "/files/" + key;
        }

        private Reply Route(string method, string path, Request request)
        {
            switch (method + " " + path)
            {
                case "POST /authenticate/apicredentials": return SignIn(request.Body<APICreds>());
                case "GET /firm/validatesubdomain": return ValidateSubDomain(request.Query("subDomain"), 0);
                case "POST /firm/createfirm": return CreateFirm(request.Body<CreateFirmDTO>());
            }

            Firm firm = Authorize(request.Http.Headers["Authorization"]);
            if (firm == null)
                return new Reply { Status = HttpStatusCode.Unauthorized };

            switch (method + " " + path)
            {
                // Firm
                case "GET /firm/getfirm": return Reply.Json(firm.Info);
                case "DELETE /firm/deletefirm":
                    Firms.Remove(firm);
                    foreach (var token in tokens.Where(x => x.Value.Item1 == firm).Select(x => x.Key).ToList())
                        tokens.Remove(token);
                    return Reply.NoContent;
                case "PUT /firm/updateapxsurchargeclient":
                    firm.Info.APXSurchargeClient = request.Body<bool>();
                    return Reply.NoContent;
                case "POST /firm/uploadapxinfo":
                    var apxInfo = request.Body<FirmDTO>();
                    firm.Info.APXMerchantProfileID = apxInfo.APXMerchantProfileID;
                    firm.Info.APXMerchantID = apxInfo.APXMerchantID;
                    firm.Info.APX2Enabled = apxInfo.APX2Enabled;
                    firm.Info.APXEnabled = true;
                    return Reply.NoContent;
                case "DELETE /firm/deleteapxinfo":
                    firm.Info.APXMerchantProfileID = firm.Info.APXMerchantID = null;
                    firm.Info.APXEnabled = firm.Info.APX2Enabled = false;
                    return Reply.NoContent;
                case "PUT /firm/updateapxfields":
                    var apxFields = request.Body<FirmDTO>();
                    firm.Info.APXMerchantID = apxFields.APXMerchantID;
                    firm.Info.APXUrl = apxFields.APXUrl;
                    return Reply.NoContent;

                // Tax entities (clients) and their users
                case "POST /taxentity/post":
                    var taxEntity = request.Body<UpdateTaxEntityDTO>();
                    taxEntity.ID = ++lastID;
                    firm.TaxEntities.Add(taxEntity);
                    return Reply.Json(taxEntity);
                case "PUT /taxentity/put":
                    var changed = request.Body<UpdateTaxEntityDTO>();
                    return Replace(firm.TaxEntities, x => x.ID == changed.ID, changed);
                case "DELETE /taxentity/delete":
                    int taxEntityID = request.QueryID("taxEntityID");
                    firm.TaxEntityUsers.RemoveAll(x => x.TaxEntity_ID == taxEntityID);
                    return Remove(firm.TaxEntities, x => x.ID == taxEntityID);
                case "GET /taxentityuser/gettaxentityusers":
                    return Reply.Json(firm.TaxEntityUsers.Where(x => SameEmail(x.Email, request.Query("email"))));
                case "POST /taxentityuser/createtaxentityuser":
                    var link = request.Body<TaxEntityUserDTO>();
                    if (!firm.TaxEntities.Any(x => x.ID == link.TaxEntity_ID) || !firm.Users.Any(x => SameEmail(x.Email, link.Email)))
                        return Reply.NotFound;
                    if (!firm.TaxEntityUsers.Any(x => x.TaxEntity_ID == link.TaxEntity_ID && SameEmail(x.Email, link.Email)))
                        firm.TaxEntityUsers.Add(link);
                    return Reply.NoContent;
                case "DELETE /taxentityuser/deletetaxentityuser":
                    var unlink = request.Body<TaxEntityUserDTO>();
                    return Remove(firm.TaxEntityUsers, x => x.TaxEntity_ID == unlink.TaxEntity_ID && SameEmail(x.Email, unlink.Email));
                case "POST /user/createuser":
                    var user = request.Body<UserDTO>();
                    var known = firm.Users.FirstOrDefault(x => SameEmail(x.Email, user.Email));
                    user.ID = known?.ID ?? ++lastID;
                    if (known != null)
                        firm.Users.Remove(known);
                    firm.Users.Add(user);
                    return Reply.Json(user);
                case "GET /user/getallusersbyfirm": return Reply.Json(firm.Users);
                case "GET /user/getallusers":
                    int usersOf = request.QueryID("taxEntityID");
                    return Reply.Json(firm.Users.Where(u => firm.TaxEntityUsers.Any(x => x.TaxEntity_ID == usersOf && SameEmail(x.Email, u.Email))));

                // Document categories and documents
                case "POST /documentcategory/createdocumentcategory":
                    var category = request.Body<DocumentCategoryDTO>();
                    category.ID = ++lastID;
                    firm.DocumentCategories.Add(category);
                    return Reply.Json(category);
                case "PUT /documentcategory/updatedocumentcategory":
                    var changedCategory = request.Body<DocumentCategoryDTO>();
                    return Replace(firm.DocumentCategories, x => x.ID == changedCategory.ID, changedCategory);
                case "DELETE /documentcategory/deletedocumentcategory":
                    return Remove(firm.DocumentCategories, x => x.ID == request.QueryID("id"));
                case "POST /document/createdocument":
                    var document = request.Body<DocumentDTO>();
                    if (!firm.TaxEntities.Any(x => x.ID == document.TaxEntity_ID) || request.File == null)
                        return Reply.NotFound;
                    document.ID = ++lastID;
                    document.IsUploading = false;
                    document.FileSize = request.File.Length;
                    document.DownloadURL = StoreFile(request.File);
                    firm.Documents.Add(document);
                    return Reply.Json(document);
                case "PUT /document/updatedocument":
                    var newVersion = request.Body<UpdateDocumentDTO>();
                    var stored = firm.Documents.FirstOrDefault(x => x.ID == newVersion.ID && x.TaxEntity_ID == newVersion.TaxEntity_ID);
                    if (stored == null || request.File == null)
                        return Reply.NotFound;
                    stored.DocumentCategory_ID = newVersion.DocumentCategory_ID;
                    stored.FileName = newVersion.FileName;
                    stored.MediaType = newVersion.MediaType;
                    stored.Year = newVersion.Year;
                    stored.Project_ID = newVersion.Project_ID;
                    stored.FileSize = request.File.Length;
                    StoreFile(request.File, stored.DownloadURL.Substring(stored.DownloadURL.LastIndexOf('/') + 1));
                    return Reply.NoContent;
                case "GET /document/getalldocuments":
                    string ofTaxEntity = request.Query("taxEntityID");
                    return Reply.Json(firm.Documents.Where(x => ofTaxEntity == null || x.TaxEntity_ID == int.Parse(ofTaxEntity)));
                case "GET /document/getnewdocuments": return Reply.Json(firm.Documents.Where(x => x.Autodownload));
                case "DELETE /document/deletedocument":
                    var gone = firm.Documents.FirstOrDefault(x => x.ID == request.QueryID("documentID") && x.TaxEntity_ID == request.QueryID("taxEntityID"));
                    if (gone == null)
                        return Reply.NotFound;
                    files.Remove(gone.DownloadURL.Substring(gone.DownloadURL.LastIndexOf('/') + 1));
                    firm.Documents.Remove(gone);
                    return Reply.NoContent;
                case "PUT /document/updatedocumentdetails":
                    return UpdateDocumentDetails(firm, request.Body<UpdateDocumentDetailsDTO>());
                case "PUT /document/batchupdatedocumentdetails":
                    foreach (var details in request.Body<BatchUpdateDocumentDetailsDTO>().docDetailsList)
                        UpdateDocumentDetails(firm, details);
                    return Reply.NoContent;
                case "PUT /document/updatealldocumentsautodownloadflag":
                    var ids = request.Body<UpdateAllAutodownloadFlagsDTO>().IDs;
                    foreach (var flagged in firm.Documents.Where(x => ids.Contains(x.ID)))
                        flagged.Autodownload = false;
                    return Reply.NoContent;

                // Billing
                case "POST /billing/createinvoice":
                    var newInvoice = request.Body<CreateInvoiceDTO>();
                    if (!firm.TaxEntities.Any(x => x.ID == newInvoice.TaxEntity_ID))
                        return Reply.NotFound;
                    var invoice = new PortalInvoice { Details = request.Body<UpdateInvoiceDTO>(), PDFName = request.FileName, PDF = request.File };
                    invoice.Details.ID = ++lastID;
                    invoice.Details.TaxEntityID = newInvoice.TaxEntity_ID;
                    firm.Invoices.Add(invoice);
                    return Reply.Json(new InvoiceDTO { ID = invoice.Details.ID });
                case "PUT /billing/updateinvoiceandpdf":
                case "PUT /billing/updateinvoice":
                    var invoiceChange = request.Body<UpdateInvoiceDTO>();
                    var existing = firm.Invoices.FirstOrDefault(x => x.Details.ID == invoiceChange.ID);
                    if (existing == null)
                        return Reply.NotFound;
                    existing.Details = invoiceChange;
                    if (request.File != null)
                    {
                        existing.PDFName = request.FileName;
                        existing.PDF = request.File;
                    }
                    return Reply.NoContent;
                case "DELETE /billing/deleteinvoice":
                    int deletedInvoice = request.Body<DeleteInvoiceDTO>().InvoiceID;
                    firm.PaymentApplications.RemoveAll(x => x.InvoiceID == deletedInvoice);
                    return Remove(firm.Invoices, x => x.Details.ID == deletedInvoice);
                case "GET /billing/getallpaymentapplications": return Reply.Json(firm.PaymentApplications);
                case "POST /billing/getpaymentapplicationsbyinvoice":
                    var invoiceIDs = request.Body<List<int>>();
                    return Reply.Json(firm.PaymentApplications.Where(x => invoiceIDs.Contains(x.InvoiceID)));
                case "POST /billing/createpaymentapplication":
                    var application = request.Body<PaymentApplicationDTO>();
                    if (!firm.Invoices.Any(x => x.Details.ID == application.InvoiceID))
                        return Reply.NotFound;
                    application.ID = ++lastID;
                    firm.PaymentApplications.Add(application);
                    return Reply.Json(application);
                case "PUT /billing/updatepaymentapplication":
                    var changedApplication = request.Body<PaymentApplicationDTO>();
                    var applied = firm.PaymentApplications.FirstOrDefault(x => x.ID == changedApplication.ID);
                    if (applied == null)
                        return Reply.NotFound;
                    applied.InvoiceID = changedApplication.InvoiceID;
                    applied.PaymentAmount = changedApplication.PaymentAmount;
                    applied.AppliedDate = changedApplication.AppliedDate;
                    return Reply.NoContent;
                case "DELETE /billing/deletepaymentapplication":
                    var deletedApplication = request.Body<DeletePaymentApplicationDTO>();
                    return Remove(firm.PaymentApplications, x => x.ID == deletedApplication.PaymentID && x.InvoiceID == deletedApplication.InvoiceID);

                // Saved payment methods
                case "POST /apxpaymentmethod/createapxpaymentmethod":
                    var paymentMethod = request.Body<APXPaymentMethodDTO>();
                    paymentMethod.ID = ++lastID;
                    firm.PaymentMethods.Add(paymentMethod);
                    return Reply.Json(paymentMethod);
                case "DELETE /apxpaymentmethod/deleteapxpaymentmethod":
                    int deletedMethod = request.Body<DeleteAPXPaymentMethodsDTO>().PaymentMethodID;
                    return Remove(firm.PaymentMethods, x => x.ID == deletedMethod);
                case "GET /apxpaymentmethod/getallapxpaymentmethods": return Reply.Json(firm.PaymentMethods);

                // Questionnaires: kept as sent, one copy for each recipient
                case "POST /questionnaire/createquestionnairepreview":
                    return Reply.Json(StoreFile(Encoding.UTF8.GetBytes(request.Json)));
                case "POST /questionnaire/createremotequestionnaire":
                    var questionnaire = JObject.Parse(request.Json);
                    var recipients = questionnaire["Recipients"].ToObject<List<CreateRemoteQuestionnaireRecipientDTO>>();
                    questionnaire.Remove("Recipients");
                    if (recipients.Count == 0)
                        return Reply.Text(HttpStatusCode.BadRequest, "A remote questionnaire needs at least one recipient.");
                    return Reply.Json(recipients.Select(recipient =>
                    {
                        questionnaire["Recipient"] = JObject.FromObject(recipient);
                        return new RemoteQuestionnaireRequestResponseDTO
                        {
                            LocalContactID = recipient.LocalContactID,
                            Email = recipient.Email,
                            URL = StoreFile(Encoding.UTF8.GetBytes(questionnaire.ToString()))
                        };
                    }).ToList());
            }
            return Reply.NotFound;
        }

        private Reply SignIn(APICreds creds)
        {
            var firm = Firms.FirstOrDefault(x => x.Info.AccountNumber == creds.AccountNumber && x.APIKey == creds.APIKey);
            if (firm == null || string.IsNullOrEmpty(creds.APIKey))
                return new Reply { Status = HttpStatusCode.Unauthorized };
            var token = Guid.NewGuid().ToString("N");
            var expiration = DateTime.UtcNow + TokenLifetime;
            tokens[token] = Tuple.Create(firm, expiration);
            return Reply.Json(new LoginResponse { Token = token, Expiration = expiration });
        }

        private Firm Authorize(string header)
        {
            if (header == null || !header.StartsWith("Bearer ") || !tokens.TryGetValue(header.Substring(7), out var entry))
                return null;
            return entry.Item2 > DateTime.UtcNow ? entry.Item1 : null;
        }

        private Reply ValidateSubDomain(string subDomain, long accountNumber)
        {
            if (string.IsNullOrEmpty(subDomain) || !Regex.IsMatch(subDomain, "^[A-Za-z0-9-]+$"))
                return Reply.Text(HttpStatusCode.BadRequest, "A subdomain may hold only letters, digits and hyphens.");
            if (Firms.Any(x => string.Equals(x.Info.SubDomain, subDomain, StringComparison.OrdinalIgnoreCase) && x.Info.AccountNumber != accountNumber))
                return Reply.Text(HttpStatusCode.BadRequest, $"The subdomain {subDomain} is taken.");
            return new Reply { Status = HttpStatusCode.OK };
        }

        /// <summary>A firm is created once per account number; creating it again gives it a new API key.</summary>
        private Reply CreateFirm(CreateFirmDTO request)
        {
            var refusal = ValidateSubDomain(request.SubDomain, request.AccountNumber);
            if (refusal.Status != HttpStatusCode.OK)
                return refusal;
            var firm = Firms.FirstOrDefault(x => x.Info.AccountNumber == request.AccountNumber);
            if (firm == null)
                Firms.Add(firm = new Firm { Info = new FirmDTO { AccountNumber = request.AccountNumber } });
            firm.Info.FirmName = request.FirmName;
            firm.Info.SubDomain = request.SubDomain;
            firm.Info.APXUrl = request.APXUrl;
            firm.Info.SettingsURL = $"{Address}/{request.SubDomain}/settings";
            firm.APIKey = Guid.NewGuid().ToString("N");
            return Reply.Json(new APICreds { APIKey = firm.APIKey, AccountNumber = firm.Info.AccountNumber });
        }

        private static Reply UpdateDocumentDetails(Firm firm, UpdateDocumentDetailsDTO details)
        {
            var document = firm.Documents.FirstOrDefault(x => x.ID == details.Document_ID && x.TaxEntity_ID == details.TaxEntity_ID);
            if (document == null)
                return Reply.NotFound;
            document.FileName = details.Filename;
            document.Autodownload = details.Autodownload;
            document.Year = details.Year;
            document.DocumentCategory_ID = details.DocumentCategory_ID;
            document.Project_ID = details.Project_ID;
            return Reply.NoContent;
        }

        private static Reply Replace<T>(List<T> list, Func<T, bool> match, T value)
        {
            int index = list.FindIndex(x => match(x));
            if (index < 0)
                return Reply.NotFound;
            list[index] = value;
            return Reply.NoContent;
        }

        private static Reply Remove<T>(List<T> list, Func<T, bool> match)
        {
            return list.RemoveAll(x => match(x)) > 0 ? Reply.NoContent : Reply.NotFound;
        }

        private static bool SameEmail(string a, string b)
        {
            return string.Equals(a, b, StringComparison.OrdinalIgnoreCase);
        }
    }
}
