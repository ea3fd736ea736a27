/*
 * Empty message whose RefreshOTDocumentsList label is its only content.
 */
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToClient
{
    [Serializable]
    [MessageLabel("RefreshOTDocumentsList")]
    public class RefreshOTDocumentsListMessage
    {
    }
}
