/*
 * Web API action invoker that runs actions marked with UseStaThreadAttribute on a dedicated task
 * scheduler, tagging the work with the caller's authorization string first. Unmarked actions go
 * straight to the base invoker. TaskFactoryExtensions.StartNewSta does the tagging through
 * ObjectExtensions.Tag and the scheduling.
 */
using AlneDex.Controllers;
using AlneDex.Models;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using System.Web.Http.Controllers;

namespace AlneDex
{
    public static class TaskFactoryExtensions
    {
        private static readonly TaskScheduler _staScheduler = new CustomTaskScheduler();

        public static Task<TResult> StartNewSta<TResult>(this TaskFactory factory, Func<TResult> action, string key)
        {
            // The tag goes on the delegate, not on the returned task, so code reading it must look
            // it up by that same delegate instance.
            action.Tag(key);
            return factory.StartNew(action, CancellationToken.None, TaskCreationOptions.None, _staScheduler);
        }
    }

    public class StaThreadEnabledHttpActionInvoker : ApiControllerActionInvoker
    {
        public override Task<HttpResponseMessage> InvokeActionAsync(HttpActionContext context,
           CancellationToken cancellationToken)
        {
            if (!(context.ActionDescriptor.GetCustomAttributes<UseStaThreadAttribute>().Any()))
            {
                return base.InvokeActionAsync(context, cancellationToken);
            }

            IEnumerable<string> headerValues;
            string authorization = string.Empty;
            // Prefers the Authorization header. Without it, when the cmd argument is an
            // MMAuthorization, a key of company, user name and the MAC address for the caller's IP
            // is turned into a token.
            if (context.Request.Headers.TryGetValues("Authorization", out headerValues))
            {
                authorization = headerValues.FirstOrDefault();
            }
            else if (authorization.Length == 0)
            {
                if (context.ActionArguments.ContainsKey("cmd"))
                {
                    MMAuthorization obj = context.ActionArguments["cmd"] as MMAuthorization;

                    if (obj != null)
                    {
                        String ip = LoginController.GetIp(context.Request);
                        String mac = LoginController.getMacByIp(ip);
                        String pKey = obj.Company + "-" + obj.UserName + "-" + mac;
                        authorization = Helper.GetToken(pKey);
                    }
                }
            }
            
            // Blocks inside the scheduled task until the base invocation finishes. The invocation
            // therefore starts on that scheduler's thread, and the returned task yields its
            // response.
            return TaskFactoryExtensions.StartNewSta(Task.Factory, () => fb(context, cancellationToken).GetAwaiter().GetResult(), authorization);

        }

        /// <summary>
        /// Exposes base.InvokeActionAsync so the lambda above can call the base method.
        /// </summary>
        Task<HttpResponseMessage> fb(HttpActionContext actionContext, CancellationToken cancellationToken)
        {
            return base.InvokeActionAsync(actionContext, cancellationToken);
        }
    }
}
