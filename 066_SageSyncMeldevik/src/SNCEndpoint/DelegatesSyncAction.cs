/*
 * Generic function delegate whose fifth parameter is passed by reference.
 */
namespace Sage.Sync.Meldevik.SNCEndpoint {

    internal delegate TResult SyncDataFunctionDelegate<T1, T2, T3, T4, T5, TResult>(
        T1 p0, T2 p1, T3 p2, T4 p3, ref T5 p4);
}
