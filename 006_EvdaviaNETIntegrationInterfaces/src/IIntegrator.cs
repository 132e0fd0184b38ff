/*
 * Entry point into the integration's parts: licensing, repository, white labelling, feature
 * support and event hooks, plus session variables keyed by name.
 */
using System.Collections.Generic;
using Evdavia.NET.Types;

namespace Evdavia.NET.Integration.Interfaces
{
    public interface IIntegrator
    {
        ILicensor Licensing { get; }
        IRepository Repository { get; }
        IWhiteLabelling WhiteLabelling { get; }
        IFeatureSupport FeautrueSupport { get; }
        IEvdaviaEvents AppEvents { get; }
        Dictionary<string, ISessionVariable> SessionVariables { get; set; }
        string CultureCode { set;  }
        eConnectionTypes DatabaseSystemType { get; }
    }
}
