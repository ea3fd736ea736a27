/*
 * Message carrying e-signature ids and document ids under the label from
 * EsignTransportMessageLabels; both lists are null until assigned.
 */
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Transport.Esign.To_Client
{
    [Serializable]
    [MessageLabel("RefreshEsignaturesAndNewEsignatureDocsMessage")]

    public class RefreshEsignaturesAndNewEsignatureDocsMessage
    {
        public RefreshEsignaturesAndNewEsignatureDocsMessage() { }


        public List<int> EsignatureIDs { get; set; }

        public List<int> DocumentIDs { get; set; }
    }
}
