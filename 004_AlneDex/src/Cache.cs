/*
 * Keeps the signed-in API sessions in one process-wide instance keyed by token. LoginController
 * logs off and removes any session under a token before adding the one it has just logged on.
 */
using System.Collections.Concurrent;
using DordeDex;

namespace AlneDex
{
    /// <summary>
    /// The signed-in API sessions, one per token handed out by LoginController.
    /// </summary>
    public class Cache
    {
        private static readonly Cache instance = new Cache();
        private readonly ConcurrentDictionary<string, APISession> sessions = new ConcurrentDictionary<string, APISession>();

        public static Cache GetCacheInstance()
        {
            return instance;
        }

        public APISession GetSession(string token)
        {
            APISession api;
            // ConcurrentDictionary throws on a null key, so a null token is answered with null
            // before any lookup.
            return token != null && sessions.TryGetValue(token, out api) ? api : null;
        }

        public void AddSessionToCache(string token, APISession api)
        {
            sessions[token] = api;
        }

        public void RemoveSessionFromCache(string token)
        {
            APISession api;
            sessions.TryRemove(token, out api);
        }
    }
}
