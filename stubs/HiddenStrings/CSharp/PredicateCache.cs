// Stand-in for the hidden predicate table PredicateCache.Shared of 001 (obfuscation helper whose decoder is not part of the code).
// It decodes nothing: each member is a book predicate keyed by its own name as text, "PredicateCache:<name>",
// matching only a book of that name. The callers (CfdiImporter) find book tables by these predicates, so that job
// rests on hidden strings. The members are typed by 001's SATBooks, so 001's project compiles this file (linked).
using System;
using SATBooks = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess.CLS_SATProcess_DAL.SATBooks;

internal sealed class PredicateCache
{
    public static readonly PredicateCache Shared = new PredicateCache();

    private static Predicate<SATBooks> Key(string name)
    {
        string key = "PredicateCache:" + name;
        return book => book.BookName == key;
    }

    public readonly Predicate<SATBooks> ph = Key("ph");
    public readonly Predicate<SATBooks> pi = Key("pi");
    public readonly Predicate<SATBooks> pj = Key("pj");
    public readonly Predicate<SATBooks> pk = Key("pk");
    public readonly Predicate<SATBooks> pl = Key("pl");
    public readonly Predicate<SATBooks> pm = Key("pm");
    public readonly Predicate<SATBooks> pn = Key("pn");
    public readonly Predicate<SATBooks> po = Key("po");
    public readonly Predicate<SATBooks> pp = Key("pp");
    public readonly Predicate<SATBooks> pq = Key("pq");
    public readonly Predicate<SATBooks> pr = Key("pr");
    public readonly Predicate<SATBooks> ps = Key("ps");
    public readonly Predicate<SATBooks> pt = Key("pt");
    public readonly Predicate<SATBooks> pu = Key("pu");
    public readonly Predicate<SATBooks> pv = Key("pv");
    public readonly Predicate<SATBooks> pw = Key("pw");
    public readonly Predicate<SATBooks> px = Key("px");
    public readonly Predicate<SATBooks> py = Key("py");
    public readonly Predicate<SATBooks> pz = Key("pz");
    public readonly Predicate<SATBooks> qa = Key("qa");
    public readonly Predicate<SATBooks> qb = Key("qb");
    public readonly Predicate<SATBooks> qc = Key("qc");
    public readonly Predicate<SATBooks> qd = Key("qd");
    public readonly Predicate<SATBooks> qe = Key("qe");
    public readonly Predicate<SATBooks> qf = Key("qf");
    public readonly Predicate<SATBooks> qg = Key("qg");
    public readonly Predicate<SATBooks> qh = Key("qh");
    public readonly Predicate<SATBooks> qi = Key("qi");
    public readonly Predicate<SATBooks> qj = Key("qj");
    public readonly Predicate<SATBooks> qk = Key("qk");
    public readonly Predicate<SATBooks> ql = Key("ql");
    public readonly Predicate<SATBooks> qm = Key("qm");
    public readonly Predicate<SATBooks> qn = Key("qn");
    public readonly Predicate<SATBooks> qo = Key("qo");
    public readonly Predicate<SATBooks> qp = Key("qp");
    public readonly Predicate<SATBooks> qq = Key("qq");
    public readonly Predicate<SATBooks> qr = Key("qr");
    public readonly Predicate<SATBooks> qs = Key("qs");
    public readonly Predicate<SATBooks> qt = Key("qt");
    public readonly Predicate<SATBooks> qu = Key("qu");
    public readonly Predicate<SATBooks> qv = Key("qv");
    public readonly Predicate<SATBooks> qw = Key("qw");
    public readonly Predicate<SATBooks> qx = Key("qx");
    public readonly Predicate<SATBooks> qy = Key("qy");
    public readonly Predicate<SATBooks> qz = Key("qz");
    public readonly Predicate<SATBooks> ra = Key("ra");
    public readonly Predicate<SATBooks> rb = Key("rb");
    public readonly Predicate<SATBooks> rc = Key("rc");
    public readonly Predicate<SATBooks> rd = Key("rd");
    public readonly Predicate<SATBooks> re = Key("re");
    public readonly Predicate<SATBooks> rf = Key("rf");
    public readonly Predicate<SATBooks> rg = Key("rg");
    public readonly Predicate<SATBooks> rh = Key("rh");
    public readonly Predicate<SATBooks> ri = Key("ri");
    public readonly Predicate<SATBooks> rj = Key("rj");
    public readonly Predicate<SATBooks> rk = Key("rk");
    public readonly Predicate<SATBooks> rl = Key("rl");
    public readonly Predicate<SATBooks> rm = Key("rm");
    public readonly Predicate<SATBooks> rn = Key("rn");
    public readonly Predicate<SATBooks> ro = Key("ro");
    public readonly Predicate<SATBooks> rp = Key("rp");
    public readonly Predicate<SATBooks> rq = Key("rq");
    public readonly Predicate<SATBooks> rr = Key("rr");
    public readonly Predicate<SATBooks> rs = Key("rs");
    public readonly Predicate<SATBooks> rt = Key("rt");
    public readonly Predicate<SATBooks> ru = Key("ru");
    public readonly Predicate<SATBooks> rv = Key("rv");
    public readonly Predicate<SATBooks> rx = Key("rx");
    public readonly Predicate<SATBooks> ry = Key("ry");
    public readonly Predicate<SATBooks> rz = Key("rz");
}
