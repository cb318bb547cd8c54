using System;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using Microsoft.Azure.ServiceBus;
using Microsoft.Azure.ServiceBus.Core;
using Microsoft.Azure.ServiceBus.Management;
using Xunit;

namespace busInterface.Tests
{
    /// <summary>A form of the program as the bus sees it: its BUS_GUID_UUID and receiveBusMessage.</summary>
    public class BusForm
    {
        public string BUS_GUID_UUID;
        public string Received = "";

        public void receiveBusMessage(string message, ref string response)
        {
            Received = message;
        }
    }

    public class BusTests : IClassFixture<BusStandIn>
    {
        /// <summary>
        /// The main program's bus start after log-in (MainForm.initializeMCEGoldBus): InitializeBus with the address,
        /// both topics and the agent, the listener (which creates the agent's subscription on the receiver topic) and the
        /// sender; the subscription check it then makes finds it. A form registered with the bus gets what the EAC side
        /// sends on the receiver topic, and SendMessage reaches the EAC side's subscription on the sender topic. Closing
        /// the component removes the agent's subscription. (One test: the component's clients are static, its listener
        /// is made once a process, as in the program.)
        /// </summary>
        [Fact]
        public void BusStartSubscribesTheAgentCarriesMessagesBothWaysAndClosingRemovesIt()
        {
            string agent = Guid.NewGuid().ToString();
            var eac = new ManagementClient(BusStandIn.Address);
            if (!eac.SubscriptionExistsAsync(BusStandIn.SenderTopic, "eac").Result) eac.CreateSubscriptionAsync(BusStandIn.SenderTopic, "eac").Wait();
            dynamic bus = BusStandIn.NewBus();
            object form = new BusForm();
            bus.AddObjectToParentList(ref form);
            bus.InitializeBus(BusStandIn.Address, BusStandIn.ReceiverTopic, BusStandIn.SenderTopic, agent, true);
            bus.InitializeBusListener(120);
            bus.InitializeBusSender();

            Assert.True(bus.CheckIfTopicSubscriptionExists(BusStandIn.Address, BusStandIn.ReceiverTopic, agent));
            string error = "";
            Assert.True(bus.CheckIfSenderTopicExists(ref error));
            Assert.True(bus.CheckIfReceiverTopicExists(ref error));

            string command = "{\"command\":\"getEACStatus\",\"BUS_GUID_UUID\":\"" + ((BusForm)form).BUS_GUID_UUID + "\"}";
            bus.SendMessage(command);
            var eac_receiver = new MessageReceiver(BusStandIn.Address, EntityNameHelper.FormatSubscriptionPath(BusStandIn.SenderTopic, "eac"));
            Message sent = eac_receiver.ReceiveAsync(TimeSpan.FromSeconds(30)).Result;
            Assert.NotNull(sent);
            Assert.Equal(command, Encoding.UTF8.GetString(sent.Body));
            eac_receiver.CompleteAsync(sent.SystemProperties.LockToken).Wait();

            string reply = "{\"command\":\"getEACStatus\",\"status\":\"OK\",\"BUS_GUID_UUID\":\"" + ((BusForm)form).BUS_GUID_UUID + "\"}";
            var eac_sender = new TopicClient(BusStandIn.Address, BusStandIn.ReceiverTopic);
            eac_sender.SendAsync(new Message(Encoding.UTF8.GetBytes(reply))).Wait();
            for (int i = 0; i < 300 && ((BusForm)form).Received == ""; i++) Thread.Sleep(100);
            Assert.Equal(reply, ((BusForm)form).Received);
            bus.RemoveObjectFromParentList(((BusForm)form).BUS_GUID_UUID);
            Task.WaitAll(eac_receiver.CloseAsync(), eac_sender.CloseAsync(), eac.DeleteSubscriptionAsync(BusStandIn.SenderTopic, "eac"));

            ((Task)bus.CloseComponent()).Wait();
            Assert.False(bus.CheckIfTopicSubscriptionExists(BusStandIn.Address, BusStandIn.ReceiverTopic, agent));
        }

        /// <summary>The sender side's own subscription (InitializeBusSender(True)) is made on the sender topic.</summary>
        [Fact]
        public void SenderSubscriptionIsCreatedOnTheSenderTopic()
        {
            string agent = Guid.NewGuid().ToString();
            dynamic bus = BusStandIn.NewBus();
            bus.InitializeBus(BusStandIn.Address, BusStandIn.ReceiverTopic, BusStandIn.SenderTopic, agent, true);
            Assert.False(bus.CheckIfTopicSubscriptionExists());
            ((Task)bus.InitializeBusSender(true)).Wait();
            Assert.True(bus.CheckIfTopicSubscriptionExists());
            Assert.False(bus.CheckIfTopicSubscriptionExists(BusStandIn.Address, BusStandIn.ReceiverTopic, agent));
            bus.DeleteTopicSubscriptions();
            Assert.False(bus.CheckIfTopicSubscriptionExists());
        }

        /// <summary>A bus set up only for sending (no listener) closes without error and removes its subscription.</summary>
        [Fact]
        public void SenderOnlyBusClosesAndRemovesItsSubscription()
        {
            string agent = Guid.NewGuid().ToString();
            dynamic bus = BusStandIn.NewBus();
            bus.InitializeBus(BusStandIn.Address, BusStandIn.ReceiverTopic, BusStandIn.SenderTopic, agent, true);
            ((Task)bus.InitializeBusSender(true)).Wait();
            ((Task)bus.CloseComponent()).Wait();
            Assert.False(bus.CheckIfTopicSubscriptionExists());
        }

        /// <summary>
        /// A wrong bus address (nothing answers there): the topic check says no and gives the reason; a topic the
        /// namespace does not hold is no error, just absent.
        /// </summary>
        [Fact]
        public void WrongBusAddressOrTopicIsReported()
        {
            dynamic wrong = BusStandIn.NewBus();
            wrong.InitializeBus("Endpoint=sb://127.0.0.2/;SharedAccessKeyName=RootManageSharedAccessKey;SharedAccessKey=c3RhbmQtaW4ta2V5", BusStandIn.ReceiverTopic, BusStandIn.SenderTopic, "agent", true);
            string error = "";
            Assert.False(wrong.CheckIfSenderTopicExists(ref error));
            Assert.NotEqual("", error);

            dynamic bus = BusStandIn.NewBus();
            bus.InitializeBus(BusStandIn.Address, "no-such-topic", BusStandIn.SenderTopic, "agent", true);
            error = "";
            Assert.False(bus.CheckIfReceiverTopicExists(ref error));
            Assert.Equal("", error);
        }

        /// <summary>
        /// A form registered with the bus (AddObjectToParentList, as 048's server settings do) gets its BUS_GUID_UUID and
        /// is found by it; a removed one is not, and the others stay.
        /// </summary>
        [Fact]
        public void RegisteredFormsAreFoundByTheirBusId()
        {
            dynamic bus = BusStandIn.NewBus();
            object first = new BusForm(), second = new BusForm();
            bus.AddObjectToParentList(ref first);
            bus.AddObjectToParentList(ref second);
            string first_id = ((BusForm)first).BUS_GUID_UUID, second_id = ((BusForm)second).BUS_GUID_UUID;
            Assert.NotEqual(first_id, second_id);
            Assert.Same(first, bus.GetObjectFromParentList(first_id));

            bus.RemoveObjectFromParentList(first_id);
            Assert.Null(bus.GetObjectFromParentList(first_id));
            Assert.Same(second, bus.GetObjectFromParentList(second_id));
            bus.RemoveObjectFromParentList(second_id);
        }
    }
}
