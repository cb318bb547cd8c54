using System;
using System.Data;
using System.Data.SqlClient;
using System.Security.Cryptography;

namespace ProcessLayerAPI.Utils
{
    /// <summary>
    /// Persistence for mobile session refresh tokens, backing table
    /// [dbo].[mobile_session_tokens] (token, user_name, agent_uuid,
    /// expiration_timestamp, created_at, updated_at).
    ///
    /// This is the only class that knows the table name and column list.
    /// </summary>
    public static class MobileRefreshTokens
    {
        private const string Table = "[dbo].[mobile_session_tokens]";

        /// <summary>
        /// 256 bits of cryptographic randomness, base64url (RFC 7636 charset) with
        /// no padding -- the same alphabet as a PKCE verifier. The token is removed
        /// from the table on rotation and logout.
        /// </summary>
        public static string NewToken()
        {
            // 32 bytes encode to 44 base64 characters including one '=' pad; after trimming the
            // token is 43 characters.
            var bytes = new byte[32];
            using (var rng = RandomNumberGenerator.Create())
            {
                rng.GetBytes(bytes);
            }
            // Mapping '+' and '/' to '-' and '_' keeps the token usable in URLs and form fields
            // without escaping.
            return Convert.ToBase64String(bytes)
                .Replace('+', '-').Replace('/', '_').TrimEnd('=');
        }

        /// <summary>
        /// Stores a fresh session token for (userName, agentUuid) with an expiry of
        /// now + idleDays. Returns the token to hand back to the app.
        /// </summary>
        public static string Issue(
            SqlConnection connection, string userName, Guid? agentUuid, int idleDays)
        {
            if (connection == null)
            {
                throw new ArgumentNullException("connection");
            }
            // Zero or negative idle windows fall back to 30 days, so a new row never starts out
            // already expired.
            if (idleDays <= 0)
            {
                idleDays = 30;
            }

            var token = NewToken();
            using (var cmd = new SqlCommand(
                "INSERT INTO " + Table + " ([user_name], [agent_uuid], [token], " +
                "[expiration_timestamp], [created_at], [updated_at]) " +
                "VALUES (@userName, @agentUuid, @token, " +
                "DATEADD(day, @idleDays, GETUTCDATE()), GETUTCDATE(), GETUTCDATE())",
                connection))
            {
                // A null user name is stored as SQL NULL; AddWithValue rejects a plain null.
                cmd.Parameters.AddWithValue("@userName", userName ?? (object)DBNull.Value);
                // Typed as uniqueidentifier so a DBNull value still carries the right SQL type.
                cmd.Parameters.Add("@agentUuid", SqlDbType.UniqueIdentifier).Value =
                    agentUuid.HasValue ? (object)agentUuid.Value : DBNull.Value;
                cmd.Parameters.AddWithValue("@token", token);
                cmd.Parameters.AddWithValue("@idleDays", idleDays);
                cmd.ExecuteNonQuery();
            }
            return token;
        }

        /// <summary>
        /// One-shot rotation. Atomically replaces the presented token with a fresh
        /// one (and a refreshed expiry) ONLY when the presented token exists and
        /// has not expired, returning its identity.
        /// </summary>
        /// <remarks>
        /// The WHERE clause enforces idle expiry inside the store, so a token idle
        /// past its window can never rotate. A known but expired token is reported
        /// as Expired and deleted; an unknown one as NotFound.
        /// </remarks>
        public static RotateResult Rotate(SqlConnection connection, string presentedToken, int idleDays)
        {
            if (connection == null)
            {
                throw new ArgumentNullException("connection");
            }

            // Defaults to NotFound, so a blank token or a miss in both queries reports NotFound.
            var result = new RotateResult { Status = RotateStatus.NotFound };
            if (string.IsNullOrWhiteSpace(presentedToken))
            {
                return result;
            }
            // Same 30-day fallback as Issue, so rotation and issue apply one window.
            if (idleDays <= 0)
            {
                idleDays = 30;
            }

            var newToken = NewToken();
            // UPDATE with the expiry test in its WHERE is a single statement, so two concurrent
            // rotations of the same token cannot both succeed; the loser sees no row.
            using (var cmd = new SqlCommand(
                "UPDATE " + Table + " SET [token] = @new, " +
                "    [expiration_timestamp] = DATEADD(day, @idleDays, GETUTCDATE()), " +
                "    [updated_at] = GETUTCDATE() " +
                "OUTPUT deleted.[user_name], deleted.[agent_uuid] " +
                "WHERE [token] = @presented AND [expiration_timestamp] > GETUTCDATE()",
                connection))
            {
                cmd.Parameters.AddWithValue("@new", newToken);
                cmd.Parameters.AddWithValue("@idleDays", idleDays);
                cmd.Parameters.AddWithValue("@presented", presentedToken);

                // The reader is closed before the follow-up commands run, which matters on a
                // connection without MARS.
                using (var reader = cmd.ExecuteReader())
                {
                    if (reader.Read())
                    {
                        result.Status = RotateStatus.Ok;
                        result.UserName = reader["user_name"] == DBNull.Value
                            ? null : reader["user_name"].ToString();
                        result.AgentUuid = reader["agent_uuid"] == DBNull.Value
                            ? (Guid?)null : (Guid)reader["agent_uuid"];
                        // Only the Ok path sets NewToken; on other statuses the generated token is
                        // discarded and never stored.
                        result.NewToken = newToken;
                        return result;
                    }
                }
            }

            // The atomic UPDATE did not rotate. Tell the caller whether the token
            // was unknown or known-but-expired.
            using (var cmd = new SqlCommand(
                "SELECT COUNT(*) FROM " + Table + " WHERE [token] = @presented",
                connection))
            {
                cmd.Parameters.AddWithValue("@presented", presentedToken);
                var count = cmd.ExecuteScalar();
                // COUNT(*) always returns a row, so the null and DBNull checks only guard the
                // conversion.
                if (count != null && count != DBNull.Value && Convert.ToInt32(count) > 0)
                {
                    // Any existing row here failed the expiry test above, since the token matched.
                    result.Status = RotateStatus.Expired;

                    // Purge the spent token now rather than leaving the expired row
                    // for a later sweep.
                    Revoke(connection, presentedToken);
                }
            }
            return result;
        }

        /// <summary>
        /// Deletes a single session token. Returns the number of rows removed
        /// (0 or 1).
        /// </summary>
        public static int Revoke(SqlConnection connection, string token)
        {
            // A null connection or blank token removes nothing and returns 0 instead of throwing.
            if (connection == null || string.IsNullOrWhiteSpace(token))
            {
                return 0;
            }
            using (var cmd = new SqlCommand(
                "DELETE FROM " + Table + " WHERE [token] = @token", connection))
            {
                cmd.Parameters.AddWithValue("@token", token);
                // Returns 0 when no row has the token, so revoking twice is harmless.
                return cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Invalidates every session token for an agent.
        /// </summary>
        public static int RevokeAllForAgent(SqlConnection connection, Guid agentUuid)
        {
            if (connection == null)
            {
                return 0;
            }
            using (var cmd = new SqlCommand(
                "DELETE FROM " + Table + " WHERE [agent_uuid] = @agentUuid", connection))
            {
                cmd.Parameters.Add("@agentUuid", SqlDbType.UniqueIdentifier).Value = agentUuid;
                // Returns how many rows were removed; 0 when the agent has none.
                return cmd.ExecuteNonQuery();
            }
        }

        /// <summary>Batch cleanup for expired rows. Safe to call from any code
        /// path that already holds a connection.</summary>
        public static int PurgeExpired(SqlConnection connection)
        {
            if (connection == null)
            {
                return 0;
            }
            using (var cmd = new SqlCommand(
                "DELETE FROM " + Table + " WHERE [expiration_timestamp] < GETUTCDATE()",
                connection))
            {
                return cmd.ExecuteNonQuery();
            }
        }

        /// <summary>Outcome of a rotation attempt. Not-found and expired are kept
        /// distinct for the caller, but both mean no valid session remains.</summary>
        public enum RotateStatus
        {
            /// <summary>Presented token is valid and was replaced; NewToken is set.</summary>
            Ok,

            /// <summary>No row has this token. The user must sign in fresh.</summary>
            NotFound,

            /// <summary>The token existed but was past its idle window; its row
            /// has been deleted. The user must sign in fresh.</summary>
            Expired,
        }

        /// <summary>
        /// Carries the rotation outcome; UserName and AgentUuid are filled only when Status is Ok.
        /// </summary>
        public class RotateResult
        {
            public RotateStatus Status { get; set; }
            public string UserName { get; set; }
            public Guid? AgentUuid { get; set; }
            public string NewToken { get; set; }
        }
    }
}
