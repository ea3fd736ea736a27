/*
 * Runs a delegate up to maxAttempts times and returns its first successful result, or default(T)
 * when every attempt fails or retrying is cut short. Exceptions from the action never reach the
 * caller, so a default result is the only sign of failure. A ServiceVersionException mentioning
 * RecoverableItemsDeletions returns at once, and errors that IsDoNotRetryException accepts end the
 * loop. Any other failure goes through HandleServerBusyException, which may sleep for the server's
 * backoff, and then a fixed one-second pause follows.
 */
using Common.Logging;
using Microsoft.Exchange.WebServices.Data;
using System;
using System.Net;
using System.Threading;

namespace AlroLor.Module
{
    public static class RetryHelper
    {
        /// <summary>
        /// A maxAttempts of zero or less skips the loop, so the action never runs and default(T) is
        /// returned. With three attempts that all fail, the action runs three times with a
        /// one-second sleep after each, including the last.
        /// </summary>
        public static T RunAction<T>(Func<T> action, ILog logger, int maxAttempts = 3)
        {
            for (var attempt = 1; attempt <= maxAttempts; attempt++)
            {
                logger.Trace($"[Retry Helper] Attempting to execute action. Attempt = {attempt.ToString()}");
                try
                {
                    return action();
                }
                catch (Exception ex)
                {
                    if (ex is ServiceVersionException && ex.Message.IndexOf("RecoverableItemsDeletions") > 0)
                    {
                        logger.Debug($"[Retry Helper] Action not supported.", ex);
                        return default(T);
                    }
                    if (IsDoNotRetryException(ex, logger))
                    {
                        logger.Debug($"[Retry Helper] Do not retry exception: {ex.Message}", ex);
                        // Leaving the loop still reaches the "Exhausted retries" trace, which
                        // reports maxAttempts even though fewer attempts ran.
                        break;
                    }
                    // A throttled failure waits for the server's backoff and then also for the
                    // one-second pause below.
                    HandleServerBusyException(ex, logger);
                    logger.Debug($"[Retry Helper] Failed to execute action. Attempt = {attempt.ToString()}", ex);
                    Thread.Sleep(1000);
                }
            }
            logger.Trace($"[Retry Helper] Exhausted retries... Attempts = {maxAttempts.ToString()}");
            return default(T);
        }

        private static bool IsDoNotRetryException(Exception ex, ILog logger)
        {
            logger.Trace("Checking is exception is one we should not retry from.");
            // Only these two error codes stop retries; a ServiceResponseException with any other
            // code is retried.
            if (ex is ServiceResponseException)
            {
                var ser = ex as ServiceResponseException;
                if (ser != null && (ser.ErrorCode == ServiceError.ErrorImpersonationFailed || ser.ErrorCode == ServiceError.ErrorNameResolutionNoResults))
                {
                    logger.Trace("Will not retry because exception is a ServiceResponseException.");
                    return true;
                }
            }
            else if (ex is ServiceRequestException)
            {
                if (ex.InnerException != null && ex.InnerException is WebException)
                {
                    var wex = ex.InnerException as WebException;
                    // ProtocolError means the server sent a complete response that signalled an
                    // HTTP-level error.
                    if (wex != null && wex.Status == WebExceptionStatus.ProtocolError)
                    {
                        logger.Trace("Will not retry because exception is a WebException with status ProtocolError.");
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Looks at the exception itself and one level of InnerException only, and returns at once
        /// when neither is a ServerBusyException.
        /// </summary>
        private static void HandleServerBusyException(Exception ex, ILog logger)
        {
            ServerBusyException serverBusyEx = null;
            if (ex is ServerBusyException)
            {
                serverBusyEx = ex as ServerBusyException;
            }
            else if (ex.InnerException != null && ex.InnerException is ServerBusyException)
            {
                serverBusyEx = ex.InnerException as ServerBusyException;
            }

            if (serverBusyEx != null)
            {
                logger.Trace("[Retry Helper] Throttling detected, sleeping for backoff:  " + serverBusyEx.BackOffMilliseconds);
                Thread.Sleep(serverBusyEx.BackOffMilliseconds);
            }
        }
    }
}
