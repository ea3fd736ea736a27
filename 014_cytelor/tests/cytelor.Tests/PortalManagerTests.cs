using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using Castle.DynamicProxy;
using cytelor.Business;
using cytelor.Http;
using cytelor.Proxy;
using cytelorPortal;
using LinqLayer;
using Newtonsoft.Json.Linq;
using PortalService.ServiceModel;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace cytelor.Tests
{
	/// <summary>
	/// PortalManager.Instance as a program reaches it, against the portal stand-in (started here on a free
	/// port, the registry's PortalEndpoint pointing at it) and the SQL Server stand-in (127.0.0.1, port
	/// STANDIN_PORT or 14330) holding LinqLayer's schema. Each test has a new portal with one staff
	/// account, with which the employee at this computer signs the firm in first.
	/// </summary>
	public class PortalManagerTests : IDisposable
	{
		private const string Email = "ann@firm.example";
		private const string Password = "s3cret";
		private readonly PortalServer portal;
		private readonly IPortalManager manager;
		private readonly int employeeID;

		static PortalManagerTests()
		{
			RegistrySettings.UseFakeReg = true;
			Utility.ForceOverrideSQLConnectionString($"Data Source=127.0.0.1,{Environment.GetEnvironmentVariable("STANDIN_PORT") ?? "14330"};Initial Catalog=PelriNorPro;User ID=sa;Password=secret");
			Utility.SetupLogger();
			Utility.DisableUI = true;
			SilentDatabaseUpdate.DoUpdates();
			if(Scalar("SELECT COUNT(*) FROM tblMyCompanyInfo2 WHERE fldCompanyID = 0").Equals(0))
			{
				Scalar("INSERT INTO tblMyCompanyInfo (fldCompanyID, fldCompanyName) VALUES (0, 'Smith CPA')");
				Scalar("INSERT INTO tblMyCompanyInfo2 (fldCompanyID, prodCode, DefaultTaxRegionID) VALUES (0, '40417', 1)");
			}
		}

		public PortalManagerTests()
		{
			var free = new TcpListener(IPAddress.Loopback, 0);
			free.Start();
			portal = new PortalServer(((IPEndPoint)free.LocalEndpoint).Port);
			free.Stop();
			portal.AddAccount(Email, Password);
			portal.Start();
			RegistrySettings.SetRegistryValue("PortalEndpoint", portal.Address);
			employeeID = Insert("INSERT INTO tblEmployees (fldFirstName, fldLastName, fldEmailAddress) VALUES ('Ann', 'Lee', @p0)", Email);
			RegistrySettings.EmployeeID = employeeID;

			manager = PortalManager.Instance;
			manager.SignIn(Employee(employeeID), Email, Password);
		}

		public void Dispose()
		{
			portal.Dispose();
		}

		[Fact]
		public void SignInStoresTheFirmsKeyAndSignOutDropsIt()
		{
			Assert.True(manager.IsAuthenticated());
			Assert.Equal(portal.ApiKey, manager.GetApiKey());
			Assert.Equal((int)portal.Records("employees").Single()["id"], Scalar("SELECT fldPortalUserID FROM tblEmployees WHERE fldEmployeeID = @p0", employeeID));

			manager.SignOut(Employee(employeeID));
			Assert.False(manager.IsAuthenticated());
			Assert.Equal("", manager.GetApiKey());
			Assert.Equal(HttpStatusCode.Unauthorized, Assert.Throws<HttpException>(() => manager.SignIn(Employee(employeeID), Email, "wrong")).StatusCode);
		}

		[Fact]
		public void TokenCheckIsFalseWhenThePortalRefusesTheKeyOrCannotBeReached()
		{
			Scalar("UPDATE tblMyCompanyInfo2 SET PortalApiKey = 'revoked' WHERE fldCompanyID = 0");
			Assert.False(manager.IsAuthenticated());

			portal.Dispose();
			Scalar("UPDATE tblMyCompanyInfo2 SET PortalApiKey = @p0 WHERE fldCompanyID = 0", portal.ApiKey);
			Assert.False(manager.IsAuthenticatedAsync().Result);
		}

		[Fact]
		public void EmployeesAreAddedUpdatedAndDeleted()
		{
			int bobID = Insert("INSERT INTO tblEmployees (fldFirstName, fldLastName, fldEmailAddress) VALUES ('Bob', 'Ray', 'bob@firm.example')");
			manager.UpdateOrAddEmployee(Employee(employeeID));
			manager.UpdateOrAddEmployee(Employee(bobID));
			Assert.Equal(new[] { "Ann", "Bob" }, portal.Records("employees").Select(x => (string)x["first_name"]));

			manager.DeleteEmployee(Employee(bobID));
			Assert.Equal(Email, (string)portal.Records("employees").Single()["email"]);
			Assert.Equal(0, Scalar("SELECT fldPortalUserID FROM tblEmployees WHERE fldEmployeeID = @p0", bobID));
		}

		[Fact]
		public void ContactGetsItsUserAndItsUnsyncedApxPaymentMethods()
		{
			string payerID = Unique("P-"), methodID = Unique("pm-");
			int contactID = NewContact("joe@client.example", payerID);
			Insert("INSERT INTO tblAPXPayment (PaymentMethodID, PaymentType, FourDigitNum, PayerID, IsDefault) VALUES (@p0, 'Visa', '4242', @p1, 0)", methodID, payerID);
			manager.UpdateOrAddContact(Contact(contactID));
			manager.UpdateOrAddContact(Contact(contactID));

			JObject client = portal.Records("contacts").Single();
			Assert.Equal((int)client["id"], Scalar("SELECT PortalID FROM ContactInformation WHERE ContactID = @p0", contactID));
			Assert.Equal(Scalar("SELECT PortalUserID FROM ContactInformation WHERE ContactID = @p0", contactID), manager.CheckEmailExists("joe@client.example"));
			Assert.Equal(0, manager.CheckEmailExists("nobody@client.example"));
			JObject method = portal.Records("apx_payment_methods").Single();
			Assert.Equal("4242", (string)method["last_four"]);
			Assert.Equal((int)method["id"], Scalar("SELECT PortalID FROM tblAPXPayment WHERE PaymentMethodID = @p0", methodID));
			Assert.True(manager.ContactExists(Contact(contactID)));

			manager.DeleteContact(Contact(contactID));
			Assert.Empty(portal.Records("contacts"));
			Assert.False(manager.ContactExists(Contact(contactID)));
		}

		[Fact]
		public void ProjectFoldersAreFoundOrMadeUnderTheProjectsRoot()
		{
			int contactID = NewClient();
			int projectID = Insert("INSERT INTO tblProject (fldProjectContactID, fldProjectAlias) VALUES (@p0, '1040')", contactID);
			Assert.Throws<RootFolderNotFoundException>(() => manager.UpdateOrAddFolder(new PortalFolder { ProjectID = projectID, Name = "2024" }));

			manager.UpdateOrAddProject(Project(projectID));
			int year = manager.UpdateOrAddFolder(new PortalFolder { ProjectID = projectID, Name = "2024" });
			Assert.Equal(year, manager.UpdateOrAddFolder(new PortalFolder { ProjectID = projectID, Name = "2024" }));
			int forms = manager.UpdateOrAddFolder(new PortalFolder { ProjectID = projectID, ParentID = year, Name = "W-2" });

			List<ProjectObject> tree = manager.GetHeirarchy(projectID);
			Assert.Equal(new[] { 0, tree[0].Id, year }, tree.Select(x => x.ParentId));
			Assert.Equal(forms, tree[2].Id);
			Assert.Equal((int)portal.Records("projects").Single()["id"], Scalar("SELECT PortalID FROM tblProject WHERE fldProjectID = @p0", projectID));
		}

		[Fact]
		public void UploadWritesOneDocumentHistoryRow()
		{
			int contactID = NewClient();
			int documentID = Insert("INSERT INTO tblDocuments (fldDocumentProjectID) VALUES (NULL)");
			byte[] content = Enumerable.Range(0, 200000).Select(x => (byte)x).ToArray();
			string path = NewFile("return.pdf", content);
			var reports = new List<FileTransferProgress>();

			int id = manager.UploadAsync(new FileInfo(path), contactID, 0, reports.Add, documentID).Result;
			Assert.Equal(new long[] { 81920, 163840, 200000 }, reports.Select(x => x.BytesTransferred));
			Assert.All(reports, x => Assert.Equal(200000, x.TotalBytes));
			Assert.Equal(1, Scalar("SELECT COUNT(*) FROM tblDocumentHistory WHERE fldDocumentID = @p0 AND fldEmployeeID = @p1 AND fldType = 14", documentID, employeeID));
			Assert.Equal(content, portal.Content("files", id));
			Assert.Equal("return.pdf", manager.GetFiles(Contact(contactID)).Single().Name);

			manager.UploadAsync(new FileInfo(path), contactID, 0, null, documentID).Wait();
			Assert.Equal(1, Scalar("SELECT COUNT(*) FROM tblDocumentHistory WHERE fldDocumentID = @p0", documentID));
		}

		[Fact]
		public void ClientFilesAreNewUntilDownloadedAndCarryMessages()
		{
			int contactID = NewClient();
			int clientID = (int)Scalar("SELECT PortalID FROM ContactInformation WHERE ContactID = @p0", contactID);
			byte[] content = { 1, 2, 3, 4 };
			portal.Add("files", new { name = "w2.pdf", contact_id = clientID, folder_id = 0, user_id = 77 }, content);
			portal.Add("esignatures", new { name = "engagement.pdf" }, new byte[] { 9, 8 });

			PortalFile file = manager.GetNewFiles(Contact(contactID)).Single();
			Assert.Equal(new object[] { "w2.pdf", 4L, 77, true }, new object[] { file.Name, file.Size, file.UserId, file.IsNew });
			Assert.Equal(file.Id, manager.GetAllNewFiles().Single().Id);
			Assert.Equal(content, ReadAll(manager.DownloadFile(file.Id)));
			Assert.Empty(manager.GetAllNewFiles());
			Assert.Equal(new byte[] { 9, 8 }, ReadAll(manager.DownloadESignatureFile((int)portal.Records("esignatures").Single()["id"])));

			int messageID = manager.PostMessage(file, "Thanks, received.");
			PortalMessage message = manager.GetMessages(file).Single();
			Assert.Equal(new object[] { messageID, "Thanks, received.", 77, Scalar("SELECT fldPortalUserID FROM tblEmployees WHERE fldEmployeeID = @p0", employeeID), "file", file.Id },
				new object[] { message.Id, message.Message, message.SentToId, message.SentFromId, message.ReferenceObject, message.ReferenceId });
		}

		[Fact]
		public void ConfirmedScheduleRequestTakesTheLocalTimesAndDeleteLeavesItInactive()
		{
			int contactID = NewClient();
			var begin = new DateTime(2024, 5, 6, 9, 0, 0);
			int scheduleID = Insert("INSERT INTO tblSchedule (fldScheduleContactID, fldScheduleEmployeeID, fldScheduleBegin, fldScheduleEnd, fldScheduleNotes) VALUES (@p0, @p1, @p2, @p3, 'Year-end review')", contactID, employeeID, begin, begin.AddHours(1));
			manager.CreateScheduleRequest(Schedule(scheduleID));
			JObject request = portal.Records("schedules").Single();
			Assert.Equal((int)request["id"], Scalar("SELECT PortalRequestID FROM tblSchedule WHERE fldScheduleID = @p0", scheduleID));
			Assert.False((bool)request["confirmed"]);

			request["begin"] = begin.AddDays(1);
			manager.ConfirmScheduleRequest(Schedule(scheduleID));
			Assert.Equal(begin, (DateTime)request["begin"]);
			Assert.True((bool)request["confirmed"]);

			manager.DeleteScheduleRequest(Schedule(scheduleID));
			Assert.False((bool)portal.Records("schedules").Single()["active"]);
		}

		[Fact]
		public void PaymentUploadPutsTheInvoiceOnThePortalFirstAndKeepsTheApplicationsId()
		{
			int contactID = NewClient();
			int invoiceID = Insert("INSERT INTO tblInvoice (fldInvoiceContactID, fldInvoiceNumber, fldInvoiceDate, fldInvoiceAmount) VALUES (@p0, 1001, @p1, 250)", contactID, new DateTime(2024, 3, 5));
			int paymentID = Insert("INSERT INTO tblPayment (fldPaymentContactID, fldPaymentAmount, fldPaymentCheckCreditCardNumber, fldPaymentDate) VALUES (@p0, 100, 'CHK-7', @p1)", contactID, new DateTime(2024, 3, 9));
			int applicationID = Insert("INSERT INTO tblPaymentInvoice (fldPIPaymentID, fldPIInvoiceID, fldPIAmount, fldPIDate) VALUES (@p0, @p1, 100, @p2)", paymentID, invoiceID, new DateTime(2024, 3, 9));
			byte[] pdf = { 37, 80, 68, 70 };
			var progress = new List<int>();

			manager.UploadPayment(Payment(contactID, paymentID), "Check", invoice => () => new MemoryStream(pdf), (count, index) => progress.Add(index));
			manager.UploadPayment(Payment(contactID, paymentID), "Check", invoice => () => new MemoryStream(pdf));
			JObject portalInvoice = portal.Records("invoices").Single();
			Assert.Equal(1001, (int)portalInvoice["number"]);
			Assert.Equal(pdf, portal.Content("invoices", (int)portalInvoice["id"]));
			Assert.Equal((int)portalInvoice["id"], Scalar("SELECT PortalID FROM tblInvoice WHERE fldInvoiceID = @p0", invoiceID));
			JObject payment = portal.Records("payments").Single();
			Assert.Equal(new object[] { (int)portalInvoice["id"], 100m, "Check", "CHK-7" }, new object[] { (int)payment["invoice_id"], (decimal)payment["amount"], (string)payment["source"], (string)payment["info"] });
			Assert.Equal((int)payment["id"], Scalar("SELECT PortalID FROM tblPaymentInvoice WHERE fldPaymentInvoiceID = @p0", applicationID));
			Assert.Equal(new[] { 1 }, progress);

			Assert.Equal((int)portalInvoice["id"], manager.GetContactPayments(Contact(contactID)).Single().Applications.Single().InvoiceId);
			portal.Add("payments", new { contact_id = payment["contact_id"], amount = 40m, source = "APX", applications = new[] { new { invoice_id = portalInvoice["id"], amount = 40m } } });
			Assert.Equal(40m, manager.GetAllNewPayments().Single().Amount);
			Assert.Equal(100m, manager.GetPortalPaymentConflicts(new List<int> { (int)payment["id"] }).Single().Amount);
		}

		[Fact]
		public void QuestionnaireIsPreviewedAndSentToRecipientsWithAnEmailAddress()
		{
			int questionnaireID = Insert("INSERT INTO PortalQuestionnaires (Xml) VALUES (@p0)", OtpXMLSerializer.ToXMLString(new QuestionnaireObject { Title = "Tax organizer" }));
			using(var web = new WebClient())
			{
				Assert.Contains("Tax organizer", web.DownloadString(manager.PreviewQuestionnaire(questionnaireID)));

				var results = manager.SendRemoteQuestionnaire(questionnaireID, new List<RemoteQuestionnaireRecipientInformation>
				{
					new RemoteQuestionnaireRecipientInformation { ContactID = 12, Email = "joe@client.example", Name = "Joe Lee" },
					new RemoteQuestionnaireRecipientInformation { ContactID = 13 }
				});
				Assert.Equal(new[] { 12, 13 }, results.Select(x => x.ContactID));
				Assert.Contains("Tax organizer", web.DownloadString(results[0].Url));
				Assert.Null(results[1].Url);
				Assert.NotNull(results[1].Error);
			}
		}

		[Fact]
		public void ApxSettingsAreKeptAndADeletedPaymentMethodStaysInactive()
		{
			manager.UploadAPXAccountInfo("profile-1", "merchant-9");
			manager.ToggleAPXPortal(true);
			Assert.Equal(new object[] { "profile-1", "merchant-9", true }, new object[] { (string)portal.Firm["apx_merchant_profile_id"], (string)portal.Firm["apx_merchant_id"], (bool)portal.Firm["apx_enabled"] });

			string payerID = Unique("P-"), methodID = Unique("pm-");
			Insert("INSERT INTO tblAPXPayment (PaymentMethodID, PaymentType, FourDigitNum, PayerID, IsDefault) VALUES (@p0, 'Visa', '1111', @p1, 1)", methodID, payerID);
			using(var methods = new APXPaymentInfoManager(payerID))
				manager.AddAPXPaymentMethod(methods.First());
			manager.DeleteAPXPaymentMethod(methodID);
			Assert.False((bool)portal.Records("apx_payment_methods").Single()["active"]);
		}

		[Fact]
		public void ScheduleChangeIsPushedToTheCytelorClientsOnlyWhenConnected()
		{
			Environment.SetEnvironmentVariable("OTPNET_HUB", null);
			manager.NotifyAvailabilityChanged(employeeID);

			var hub = new TcpListener(IPAddress.Loopback, 0);
			hub.Start();
			try
			{
				Environment.SetEnvironmentVariable("OTPNET_HUB", "127.0.0.1:" + ((IPEndPoint)hub.LocalEndpoint).Port);
				manager.NotifyScheduleChange(42, true);
				using(TcpClient client = hub.AcceptTcpClient())
				using(var reader = new StreamReader(client.GetStream()))
				{
					JObject post = JObject.Parse(reader.ReadLine());
					Assert.Equal("cytelor", (string)post["targets"].Single());
					JObject message = JObject.Parse((string)post["message"]);
					Assert.Equal(new object[] { "onScheduleChange", 42, true }, new object[] { (string)message["type"], (int)message["args"]["sched_id"], (bool)message["args"]["is_deleted"] });
				}
			}
			finally
			{
				hub.Stop();
				Environment.SetEnvironmentVariable("OTPNET_HUB", null);
			}
		}

		[Fact]
		public void LinqLayerContactIsDuckTypedOntoThePortalInterface()
		{
			Contact local = Contact(NewContact("joe@client.example", null));
			IContact contact = new ProxyEngine(new ProxyGenerator()).Create<IContact>(local);
			Assert.Equal(new object[] { local.ContactID, "Lee, Joe", "joe@client.example" }, new object[] { contact.ContactID, contact.FullName, contact.EmailAddress });
			Assert.Throws<MissingMemberException>(() => new ProxyEngine(new ProxyGenerator()).Create<IInvoice>(local).InvoiceNumber);

			IContact renamed = new ProxyEngine(new ProxyGenerator(), new[] { new FileAsFirstName() }).Create<IContact>(local);
			Assert.Equal("Joe", renamed.FullName);
			Assert.Equal(local.ContactID, renamed.ContactID);
		}

		private class FileAsFirstName : ProxyConfiguration<IContact, Contact>
		{
			public FileAsFirstName()
			{
				Map(x => x.FullName, x => x.FirstName, (x, value) => x.FirstName = value);
			}
		}

		private static Employee Employee(int id)
		{
			return new EmployeeManager(id).First();
		}

		private static Contact Contact(int id)
		{
			using(var contacts = new ContactManager(id, ContactManager.ID_Type.ContactID, -1))
				return contacts.First();
		}

		private static Project Project(int id)
		{
			return new ProjectManager(id).First();
		}

		private static Schedule Schedule(int id)
		{
			return new ScheduleManager(id, ScheduleManager.ID_Type.ScheduleID).First();
		}

		private static Payment Payment(int contactID, int id)
		{
			return new PaymentManager(contactID, id).First();
		}

		private static int NewContact(string email, string payerID)
		{
			return Insert("INSERT INTO tblContacts (fldCompanyName, fldFirstName, fldLastName, fldCompanyID, fldCurrent, fldEmailAddress, APXPayerID) VALUES ('Lee, Joe', 'Joe', 'Lee', 0, 1, @p0, @p1)", email, (object)payerID ?? DBNull.Value);
		}

		/// <summary>A contact that is also a client on the portal.</summary>
		private int NewClient()
		{
			int contactID = NewContact("joe@client.example", null);
			manager.UpdateOrAddContact(Contact(contactID));
			return contactID;
		}

		/// <summary>An id no earlier run left in the database (APX payer ids are at most 20 characters).</summary>
		private static string Unique(string prefix)
		{
			return prefix + Guid.NewGuid().ToString("N").Substring(0, 12);
		}

		private static byte[] ReadAll(Stream stream)
		{
			using(stream)
			using(var memory = new MemoryStream())
			{
				stream.CopyTo(memory);
				return memory.ToArray();
			}
		}

		private static string NewFile(string name, byte[] content)
		{
			string folder = Path.Combine(Path.GetTempPath(), "cytelorTests", Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
			File.WriteAllBytes(Path.Combine(folder, name), content);
			return Path.Combine(folder, name);
		}

		/// <summary>Runs one statement with @p0, @p1 ... and returns its first value (null for none or NULL).</summary>
		private static object Scalar(string sql, params object[] values)
		{
			using(var connection = new SqlConnection(Utility.GetSQLConnectionString(30)))
			using(var command = new SqlCommand(sql, connection))
			{
				for(int i = 0; i < values.Length; i++)
					command.Parameters.AddWithValue("@p" + i, values[i]);
				connection.Open();
				object value = command.ExecuteScalar();
				return value is DBNull ? null : value;
			}
		}

		private static int Insert(string sql, params object[] values)
		{
			return Convert.ToInt32(Scalar(sql + " SELECT CONVERT(int, SCOPE_IDENTITY())", values));
		}
	}
}
