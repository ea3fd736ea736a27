using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using cytelor.Business;
using LinqLayer;
using PortalService.ServiceModel;

namespace cytelor
{
	/// <summary>
	/// The client of the hosted portal: what the programs call through <see cref="PortalManager.Instance"/>.
	/// </summary>
	public interface IPortalManager
	{
		void SignIn(Employee employee, string email, string password);
		void SignOut(Employee employee);
		Task<bool> IsAuthenticatedAsync();
		bool IsAuthenticated();
		string GetApiKey();
		void UpdateOrAddEmployee(Employee employee);
		void DeleteEmployee(Employee employee);
		Task<int> UploadAsync(FileInfo file, int contactID, int projectID, Action<FileTransferProgress> progressCallback, int documentID);
		void DeleteFile(int id);
		List<PortalFile> GetFiles(Contact contact);
		List<ProjectObject> GetHeirarchy(int projectID);
		List<PortalFile> GetNewFiles(Contact contact);
		List<PortalFile> GetAllNewFiles();
		FileTransferStream DownloadFile(int portalFileID);
		FileTransferStream DownloadESignatureFile(int esigID);
		void UpdateOrAddProject(Project project);
		int UpdateOrAddFolder(PortalFolder folder);
		void DeleteProject(Project project);
		void UpdateOrAddContact(Contact contact, bool setMainContact = false);
		void ReAddContact(Contact contact);
		void DeleteContact(Contact contact);
		int CheckEmailExists(string email);
		void ChangeEmail(Contact contact, string newEmail);
		[Obsolete("This will no longer be used due to OTP-3739")]
		void ChangePassword(Contact contact, string newPassword);
		bool ContactExists(Contact contact);
		void NotifyAvailabilityChanged(int employeeID);
		void NotifyScheduleChange(int sched_id, bool is_deleted);
		void CreateScheduleRequest(Schedule schedule);
		void DeleteScheduleRequest(Schedule schedule);
		void ConfirmScheduleRequest(Schedule schedule);
		int PostMessage(PortalFile file, string message);
		List<PortalMessage> GetMessages(PortalFile file);
		int UploadInvoice(Invoice invoice, Func<Stream> pdf);
		void UpdateInvoice(Invoice invoice, Func<Stream> pdf);
		void DeleteInvoice(int portalInvoiceID);
		void UploadPayment(Payment payment, string Source, Func<IInvoice, Func<Stream>> InvoiceCreationFunction, PortalManager.ProgressCallback cb = null);
		void DeletePaymentApplications(int PaymentPortalID);
		List<PortalPaymentUtility.PortalPayment> GetContactPayments(Contact CurrentContact);
		List<PortalPaymentUtility.PortalPayment> GetAllNewPayments();
		List<PortalPaymentUtility.PortalPayment> GetPortalPaymentConflicts(List<int> portalIDs);
		string PreviewQuestionnaire(int questionnaireID);
		List<RemoteQuestionnaireRecipientCreationResult> SendRemoteQuestionnaire(int questionnaireID, List<RemoteQuestionnaireRecipientInformation> contactInfo);
		void UploadAPXAccountInfo(string merchantProfileID, string merchantID);
		int AddAPXPaymentMethod(APXPaymentInfo apxPaymentMethod);
		void DeleteAPXPaymentMethod(string apxPaymentMethodID);
		void ToggleAPXPortal(bool apxEnabled);
	}
}
