/*
 * Hands a sales transfer request to an external connector over private MSMQ queues and waits for
 * its reply. The public method logs the API session off and stamps the session's company and
 * credentials onto the request. It then puts the request on the request queue, blocks up to 90
 * seconds on the response queue, and unpacks the reply's code, message and data rows. A static
 * lock lets only one transfer in the process use the queues at a time. The session is logged back
 * on however the call ends.
 */
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Net;
using AlneDex.Models;
using DordeDex;
using System.Messaging;

namespace AlneDex.Classes
{
    public static class TransferToSales
    {
        private static readonly object transferLock = new object();

        public static void SendRequestThroughEXTAppConnector(APISession api, SalesTransferTransactionDefinitionMSMQ requestData, out HttpStatusCode code, out string message, out List<ExpandoObject> res)
        {
            MessageQueue requestQueue = null;
            MessageQueue responseQueue = null;
            System.Messaging.Message msg = null;
            System.Messaging.Message response = null;
            bool lockTaken = false;
            try
            {
                //We need to logoff the api session as soon as the payload is ready
                api.Logoff(false);

                // The lock is held until the finally block. Opening a queue purges it, so a second
                // concurrent transfer would otherwise wipe this one's request or reply.
                System.Threading.Monitor.Enter(transferLock, ref lockTaken);

                string queueLabelTemplate = "IxviLor {0} Queue for integration between desktop accounting and IxviLor Manufacturing EXT";
                requestQueue = getMessageQueue(@".\Private$\IxviLorRequest" ,string.Format(queueLabelTemplate, "Request"), MessageQueueAccessRights.ReceiveMessage);
                requestQueue.Formatter = new XmlMessageFormatter(new Type[] { typeof(SalesTransferTransactionDefinitionMSMQ) });

                responseQueue = getMessageQueue(@".\Private$\IxviLorResponse" ,string.Format(queueLabelTemplate, "Response"), MessageQueueAccessRights.WriteMessage);
                responseQueue.Formatter = new XmlMessageFormatter(new Type[] { typeof(MMResponse) });

                TimeSpan waitTime = new TimeSpan(0, 0, 90);

                msg = new System.Messaging.Message();
                msg.Label = "Sales Transfer Request";
                requestData.CompanyName = api.CompanyName;
                requestData.UserID = api.userID;
                requestData.EncryptedPassword = api.EncryptedPassword;
                msg.Body = requestData;
                // If the connector does not pick the request up within the same 90 seconds, it
                // expires rather than being processed after the caller has given up.
                msg.TimeToBeReceived = waitTime;

                requestQueue.Send(msg);

                // Receive throws if no reply arrives in time; the catch turns that, like any other
                // failure, into BadRequest with a generic message and an empty list.
                response = responseQueue.Receive(waitTime);
                MMResponse response_MMResponse = (MMResponse)response.Body;

                code = response_MMResponse.Code;
                message = response_MMResponse.Message;
                res = response_MMResponse.Data.ConvertAll(sExpandoObject => sExpandoObject.ToExpando());
                
            }
            catch(Exception)
            {
                message = "There was an error while processing the sales transfer through the app connector.";
                code = HttpStatusCode.BadRequest;
                res = new List<ExpandoObject>();
            }
            finally
            {
                if (response != null) response.Dispose();
                if (msg != null) msg.Dispose();
                if (responseQueue != null) responseQueue.Dispose();
                if (requestQueue != null) requestQueue.Dispose();
                if (lockTaken) System.Threading.Monitor.Exit(transferLock);
                api.LogBackOn(true);
            }

        }

        /// <summary>
        /// A queue created here stays its creator's; every other account, the connector's
        /// (MMWebAppConnector) among them, may only look it up and, as connectorRights say, take
        /// requests from it or put replies on it.
        /// </summary>
        private static MessageQueue getMessageQueue(string messagePath, string queueLabel, MessageQueueAccessRights connectorRights)
        {
            MessageQueue queue;
            if (MessageQueue.Exists(messagePath))
            {
                queue = new MessageQueue(messagePath);
                // Purging drops leftovers, such as a late reply to an earlier timed-out transfer,
                // which Receive would otherwise return as this call's answer.
                queue.Purge();
            }
            else
            {
                queue = MessageQueue.Create(messagePath);
                queue.SetPermissions("Everyone", MessageQueueAccessRights.GetQueueProperties | connectorRights, AccessControlEntryType.Set);
                queue.Label = queueLabel;
            }

            return queue;
        }
    }
}
