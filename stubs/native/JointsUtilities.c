/* Stand-in for the host's native joints utility library (JointsUtilities9x64.dll): the design
 * modules call these four functions by P/Invoke with COM interface pointers of the host's objects.
 * This shim forwards each call, pointers unchanged, to the managed stand-in, which registers itself
 * when HostTypeLibs loads (AstSTEELAUTOMATIONLib.JointsUtilities) and does the work.
 * Built with gcc by stubs/HostTypeLibs/native.targets. */
#include <stdio.h>

typedef void (*SortPointsFn)(void **points, void *vector);
typedef void (*GaugeLinesDistFn)(void *beam, double *gaugeDist, int bLargestDist);
typedef void (*DistPlFromUpperFlFn)(void *joint, void *mainBeam, void *secBeam, double *dist);
typedef void (*AutocopeFn)(int *isTop, int *isBottom, int connType, void *mainBeam, void *secBeam);

static SortPointsFn s_sortPoints;
static GaugeLinesDistFn s_gaugeLinesDist;
static DistPlFromUpperFlFn s_distPlFromUpperFl;
static AutocopeFn s_autocope;

/* Called once by the managed side with its four entry points. */
void JointsUtilities_Register(SortPointsFn sortPoints, GaugeLinesDistFn gaugeLinesDist,
                              DistPlFromUpperFlFn distPlFromUpperFl, AutocopeFn autocope)
{
    s_sortPoints = sortPoints;
    s_gaugeLinesDist = gaugeLinesDist;
    s_distPlFromUpperFl = distPlFromUpperFl;
    s_autocope = autocope;
}

static int registered(const char *name, const void *fn)
{
    if (!fn)
        fprintf(stderr, "JointsUtilities: %s called before the managed side was registered\n", name);
    return fn != NULL;
}

void SortPoints(void **points, void *vector)
{
    if (registered("SortPoints", s_sortPoints))
        s_sortPoints(points, vector);
}

void GetGaugeLinesDist(void *beam, double *gaugeDist, int bLargestDist)
{
    if (registered("GetGaugeLinesDist", s_gaugeLinesDist))
        s_gaugeLinesDist(beam, gaugeDist, bLargestDist);
}

void getDistPlFromUpperFl_SSEndPLate(void *joint, void *mainBeam, void *secBeam, double *dist)
{
    if (registered("getDistPlFromUpperFl_SSEndPLate", s_distPlFromUpperFl))
        s_distPlFromUpperFl(joint, mainBeam, secBeam, dist);
}

void checkIfAutocopeIsEnabled(int *isTop, int *isBottom, int connType, void *mainBeam, void *secBeam)
{
    if (registered("checkIfAutocopeIsEnabled", s_autocope))
        s_autocope(isTop, isBottom, connType, mainBeam, secBeam);
}
