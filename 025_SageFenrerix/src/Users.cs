using Sage.Fenrerix.Common;
using Sage.Fenrerix.Interfaces;
using Sage.Fenrerix.Models;
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Sage.Fenrerix
{
    /// <summary>
    /// Wraps the users routes in the same way as contacts.
    /// </summary>
    public class Users : IUsers
    {
        public Users(IClient client)
        {
            _client = client ?? throw new ArgumentNullException(nameof(client));
        }

        private readonly IClient _client;

        public async Task<IEnumerable<UserEntity>> All(IRequestFilter<UserEntity> filter = null)
        {
            var root = await _client.SendAsync<UsersRootEntity>(Routes.UsersGet + filter, HttpMethod.Get);
            var rv = new List<UserEntity>();
            do
            {
                rv.AddRange(root.Users);
                if (root.MetaData.Pagination.Links.Next == null)
                    break;
                root = await _client.SendAsync<UsersRootEntity>(root.MetaData.Pagination.Links.Next.Href, HttpMethod.Get);
            } while (true);
            return rv;
        }

        public async Task<UserEntity> Create(UserEntity user)
        {
            if (user == null)
                throw new ArgumentNullException(nameof(user));
            return (await _client.SendAsync<UserRootEntity, UserRootEntity>(Routes.UserCreate, HttpMethod.Post, new UserRootEntity(user))).User;
        }

        public async Task Delete(string userId)
        {
            if (string.IsNullOrWhiteSpace(userId))
                throw new ArgumentNullException(nameof(userId));
            await _client.SendAsync(string.Format(Routes.UserDelete, userId), HttpMethod.Delete);
        }

        public async Task<string> GenerateApiKey(string userId)
        {
            if (string.IsNullOrWhiteSpace(userId))
                throw new ArgumentNullException(nameof(userId));
            return await _client.SendAsync<string>(string.Format(Routes.UserGenerateKey, userId), HttpMethod.Post);
        }

        public async Task<UserEntity> Get(string userId)
        {
            if (string.IsNullOrWhiteSpace(userId))
                throw new ArgumentNullException(nameof(userId));
            return (await _client.SendAsync<UserRootEntity>(string.Format(Routes.UserGet, userId), HttpMethod.Get)).User;
        }

        public async Task<UserEntity> Me()
        {
            return (await _client.SendAsync<UserRootEntity>(Routes.UserMe, HttpMethod.Get)).User;
        }

        public async Task<UserEntity> Update(string userId, UserEntity user)
        {
            if (string.IsNullOrWhiteSpace(userId))
                throw new ArgumentNullException(nameof(userId));
            if (user == null)
                throw new ArgumentNullException(nameof(user));
            return (await _client.SendAsync<UserRootEntity, UserRootEntity>(string.Format(Routes.UserUpdate, userId), HttpMethod.Put, new UserRootEntity(user))).User;
        }
    }
}
