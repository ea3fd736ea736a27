/*
 * Holds the label string that RefreshEsignaturesAndNewEsignatureDocsMessage declares in its
 * MessageLabel attribute.
 */
namespace AlneBex.ServiceModel.Transport.Esign
{
    public class EsignTransportMessageLabels
    {
        public EsignTransportMessageLabels()
        {
        }

        public const string RefreshEsignaturesAndNewEsignatureDocsMessage = "RefreshEsignaturesAndNewEsignatureDocsMessage";
        
    }
}
