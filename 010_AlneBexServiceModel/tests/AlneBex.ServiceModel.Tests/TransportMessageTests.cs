using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.OTWCompanyInfo;
using AlneBex.ServiceModel.Transport.OTWCompanyInfo.ToClient;
using Xunit;

namespace AlneBex.ServiceModel.Tests
{
    public class TransportMessageTests
    {
        [Fact]
        public void MessageCrossesTheWireWithItsLabelAndAddress()
        {
            var sent = new TransportMessage<RefreshWIPLockDateMessage>
            {
                Message = new RefreshWIPLockDateMessage(),
                To = TransportClientType.OTXConfigurationApp | TransportClientType.OutlookTime,
            };
            var formatter = new BinaryFormatter();
            var stream = new MemoryStream();
            formatter.Serialize(stream, sent);
            stream.Position = 0;

            var received = (TransportMessage)formatter.Deserialize(stream);

            Assert.IsType<TransportMessage<RefreshWIPLockDateMessage>>(received);
            Assert.Equal(OTWCompanyInfoTransportMessageLabels.RefreshWIPLockDateMessage, received.MessageLabel);
            Assert.Equal(sent.To, received.To);
        }
    }
}
