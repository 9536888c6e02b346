#!/usr/bin/env python3
"""Stand-in for the outside services of BlastStation2, which cannot be reached here.

One HTTP proxy on 127.0.0.1, reached through the proxy setting the program already reads (the
Internet Settings ProxyEnable / ProxyServer values of the user's registry). It answers
- NCBI's BLAST URL API, http://www.ncbi.nlm.nih.gov/blast/Blast.cgi: CMD=Put, Get (HTML or XML)
  and Delete;
- EBI's WSWUBlast SOAP service, http://www.ebi.ac.uk/cgi-bin/webservices/WSWUBlast: runWUBlast,
  checkStatus, getResults and poll, SOAP RPC/encoded;
- NCBI's FTP folder of BLAST databases, ftp://ftp.ncbi.nlm.nih.gov/blast/db/, listed the way a
  Squid proxy lists an FTP folder, with archives of databases it makes from the same files.
Every search runs for real with Debian's ncbi-blast+ over a DNA and a protein database that it
makes at start from dna.fasta and protein.fasta beside this file. Requests for any other host, the
vendor's start-up and download server among them, are refused (that server is a licence service).

Usage: server.py PORTFILE WORKDIR   (binds a free port on 127.0.0.1 and writes it to PORTFILE)
"""
import base64, html, os, random, re, string, subprocess, sys, tarfile, tempfile, threading, time
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, urlsplit

WORK = sys.argv[2] if len(sys.argv) > 2 else tempfile.mkdtemp()
DNA_DB = os.path.join(WORK, "standin_dna")
PROTEIN_DB = os.path.join(WORK, "standin_protein")
ARCHIVES = os.path.join(WORK, "archives")
jobs = {}  # id -> {"done": bool, "text": str, "xml": str, "failed": bool}


def database(program):
    return DNA_DB if program in ("blastn", "tblastn", "tblastx") else PROTEIN_DB


def blast(program, query, opts):
    """Runs one search; returns (text report, BLAST XML), or raises on a blast error."""
    with tempfile.NamedTemporaryFile("w", suffix=".fasta", delete=False) as f:
        f.write(query if query.lstrip().startswith(">") else ">query\n" + query)
    try:
        out = []
        for fmt in ("0", "5"):
            run = subprocess.run([program, "-db", database(program), "-query", f.name, "-outfmt", fmt] + opts,
                                 capture_output=True, text=True)
            if run.returncode != 0:
                raise RuntimeError(run.stderr.strip())
            out.append(run.stdout)
        return out
    finally:
        os.unlink(f.name)


def start(query, program, opts, make_xml=None):
    """Starts a search on its own thread and returns its new id."""
    rid = "".join(random.choice(string.ascii_uppercase + string.digits) for _ in range(11))
    jobs[rid] = {"done": False, "failed": False, "text": "", "xml": ""}

    def work():
        try:
            text, xml = blast(program, query, opts)
            jobs[rid].update(text=text, xml=make_xml(xml) if make_xml else xml)
        except Exception as e:  # reported as a failed job
            jobs[rid].update(failed=True, text=str(e))
        jobs[rid]["done"] = True
    threading.Thread(target=work, daemon=True).start()
    return rid


def options(program, expect=None, word=None, matrix=None, gaps=None, low=None, qfrom=0, qto=0, code=None, strand=None):
    opts = []
    if expect:
        opts += ["-evalue", expect]
    if word and program != "tblastx" or word and program == "tblastx" and int(word) <= 3:
        opts += ["-word_size", word]
    if matrix and program != "blastn":
        opts += ["-matrix", matrix.upper()]
    if gaps and program != "tblastx" and len(gaps.split()) == 2:
        opts += ["-gapopen", gaps.split()[0], "-gapextend", gaps.split()[1]]
    if low is not None:
        opts += ["-dust" if program == "blastn" else "-seg", "yes" if low else "no"]
    if int(qfrom or 0) > 0 and int(qto or 0) >= int(qfrom):
        opts += ["-query_loc", "%s-%s" % (qfrom, qto)]
    if code and program in ("blastx", "tblastx"):
        opts += ["-query_gencode", code]
    if strand in ("top", "bottom") and program in ("blastn", "blastx", "tblastx"):
        opts += ["-strand", "plus" if strand == "top" else "minus"]
    return opts


# ---------------------------------------------------------------- NCBI BLAST URL API
def ncbi(form):
    get = lambda k: form.get(k, [""])[0]
    cmd = get("CMD").lower()
    if cmd == "put":
        program = get("PROGRAM") or "blastn"
        code = get("GENETIC_CODE") or get("QUERY_GENETIC_CODE")
        opts = options(program, get("EXPECT"), get("WORD_SIZE"), get("MATRIX_NAME"), get("GAPCOSTS"),
                       get("FILTER") == "L" if "FILTER" in form else False, get("QUERY_FROM"), get("QUERY_TO"),
                       code.strip("()").split("(")[-1].strip(")") if code else None)
        rid = start(get("QUERY"), program, opts)
        return "<html><body><!--QBlastInfoBegin\n    RID = %s\n    RTOE = 1\nQBlastInfoEnd\n--></body></html>\n" % rid
    rid = get("RID")
    job = jobs.get(rid)
    if cmd == "delete":
        jobs.pop(rid, None)
        return "<html><body>Deleted %s</body></html>\n" % html.escape(rid)
    if job is None:
        return "<html><body><!--QBlastInfoBegin\n    Status=UNKNOWN\nQBlastInfoEnd\n--></body></html>\n"
    if not job["done"]:
        return "<html><body><!--QBlastInfoBegin\n    Status=WAITING\nQBlastInfoEnd\n--></body></html>\n"
    if job["failed"]:
        return "<html><body><!--QBlastInfoBegin\n    Status=FAILED\nQBlastInfoEnd\n-->%s</body></html>\n" % html.escape(job["text"])
    if get("FORMAT_TYPE").upper() == "XML":
        return job["xml"]
    return ("<html><body><!--QBlastInfoBegin\n    Status=READY\nQBlastInfoEnd\n-->\n<PRE>\n%s</PRE>\n</body></html>\n"
            % html.escape(job["text"]))


# ---------------------------------------------------------------- EBI WSWUBlast SOAP service
SOAP = ('<?xml version="1.0" encoding="utf-8"?>\n<soap:Envelope xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/" '
        'xmlns:soapenc="http://schemas.xmlsoap.org/soap/encoding/" xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance" '
        'xmlns:xsd="http://www.w3.org/2001/XMLSchema" xmlns:tns="http://www.ebi.ac.uk/WSWUBlast">'
        '<soap:Body soap:encodingStyle="http://schemas.xmlsoap.org/soap/encoding/">%s</soap:Body></soap:Envelope>\n')
RESULTS = [("tooloutput", "txt"), ("toolxml", "xml")]


def ebi_xml(blast_xml, program, db):
    """EBI's XML result (EBIApplicationResult) made from the BLAST XML of the same search."""
    src = ET.fromstring(blast_xml.encode())
    it = src.find("BlastOutput_iterations/Iteration")
    out = ['<?xml version="1.0" encoding="UTF-8"?>',
           '<EBIApplicationResult xmlns="http://www.ebi.ac.uk/schema">',
           '<Header><program name="WU-%s"/><parameters><sequences total="1"><sequence number="1" name="%s" length="%s"/>'
           '</sequences><databases total="1"><database number="1" name="%s"/></databases></parameters></Header>'
           % (program, html.escape(src.findtext("BlastOutput_query-def") or "", True), src.findtext("BlastOutput_query-len"),
              html.escape(db, True)),
           "<SequenceSimilaritySearchResult>"]
    hits = it.findall("Iteration_hits/Hit") if it is not None else []
    out.append('<hits total="%d">' % len(hits))
    for n, h in enumerate(hits, 1):
        acc = h.findtext("Hit_accession")
        out.append('<hit number="%d" database="%s" id="%s" ac="%s" length="%s" description="%s"><alignments total="%d">'
                   % (n, html.escape(db, True), acc, acc, h.findtext("Hit_len"), html.escape(h.findtext("Hit_def") or "", True),
                      len(h.findall("Hit_hsps/Hsp"))))
        for hsp in h.findall("Hit_hsps/Hsp"):
            length = int(hsp.findtext("Hsp_align-len"))
            pct = lambda tag: round(100.0 * int(hsp.findtext(tag) or 0) / length)
            out.append('<alignment number="%s"><score>%s</score><bits>%s</bits><expectation>%s</expectation>'
                       '<identity>%d</identity><positives>%d</positives>'
                       '<querySeq start="%s" end="%s">%s</querySeq><pattern>%s</pattern><matchSeq start="%s" end="%s">%s</matchSeq>'
                       '</alignment>' % (hsp.findtext("Hsp_num"), hsp.findtext("Hsp_score"), hsp.findtext("Hsp_bit-score"),
                                         hsp.findtext("Hsp_evalue"), pct("Hsp_identity"), pct("Hsp_positive"),
                                         hsp.findtext("Hsp_query-from"), hsp.findtext("Hsp_query-to"), hsp.findtext("Hsp_qseq"),
                                         html.escape(hsp.findtext("Hsp_midline") or ""), hsp.findtext("Hsp_hit-from"),
                                         hsp.findtext("Hsp_hit-to"), hsp.findtext("Hsp_hseq")))
        out.append("</alignments></hit>")
    out.append("</hits></SequenceSimilaritySearchResult></EBIApplicationResult>")
    return "\n".join(out) + "\n"


def ebi(body):
    """Answers one RPC/encoded call; parts given by reference (href="#id") are followed."""
    root = ET.fromstring(body)
    ids = {e.get("id"): e for e in root.iter() if e.get("id")}
    deref = lambda e: ids.get(e.get("href", "")[1:], e)
    call = next(iter(root.find("{http://schemas.xmlsoap.org/soap/envelope/}Body")))
    op = call.tag.split("}")[-1]
    args = {c.tag.split("}")[-1]: deref(c) for c in call}
    text = lambda e, k: next((c.text or "" for c in e if c.tag.split("}")[-1] == k), "")
    if op == "runWUBlast":
        p = args["params"]
        seqs = [deref(i) for i in args["content"]]
        query = next(text(s, "content") for s in seqs if text(s, "type") == "sequence")
        program, db = text(p, "program") or "blastn", text(p, "database")
        matrix = text(p, "matrix")
        low = text(p, "filter") not in ("", "none")
        opts = options(program, text(p, "exp") or None, None, matrix if matrix.lower().startswith(("blosum", "pam")) else None,
                       None, low, strand=text(p, "strand"))
        rid = "wublast-" + start(query, program, opts, lambda x: ebi_xml(x, program, db))
        return "<tns:runWUBlastResponse><jobid xsi:type=\"xsd:string\">%s</jobid></tns:runWUBlastResponse>" % rid
    job = jobs.get((args["jobid"].text or "")[len("wublast-"):])
    if job is None:
        raise KeyError("unknown job")
    if op == "checkStatus":
        status = "RUNNING" if not job["done"] else ("ERROR" if job["failed"] else "DONE")
        return "<tns:checkStatusResponse><status xsi:type=\"xsd:string\">%s</status></tns:checkStatusResponse>" % status
    if op == "getResults":
        items = "".join('<item xsi:type="tns:WSFile"><type xsi:type="xsd:string">%s</type><ext xsi:type="xsd:string">%s</ext></item>'
                        % r for r in RESULTS)
        return ('<tns:getResultsResponse><results xsi:type="soapenc:Array" soapenc:arrayType="tns:WSFile[%d]">%s</results>'
                '</tns:getResultsResponse>' % (len(RESULTS), items))
    if op == "poll":
        data = job["xml"] if args["type"].text == RESULTS[1][0] else job["text"]
        return ("<tns:pollResponse><output xsi:type=\"xsd:base64Binary\">%s</output></tns:pollResponse>"
                % base64.b64encode(data.encode()).decode())
    raise KeyError("unknown operation " + op)


# ---------------------------------------------------------------- NCBI FTP folder, through a proxy
def ftp_listing():
    rows = []
    for name in sorted(os.listdir(ARCHIVES)) if os.path.isdir(ARCHIVES) else []:
        st = os.stat(os.path.join(ARCHIVES, name))
        size = st.st_size
        size = "%dK" % -(-size // 1024) if size < 1024 * 1024 else "%dM" % -(-size // (1024 * 1024))
        when = time.strftime("%b %d %H:%M", time.localtime(st.st_mtime))
        rows.append('<A HREF="%s"><IMG border="0" SRC="/squid-internal-static/icons/silk/box.png" ALT="[FILE]"></A> '
                    '<A HREF="%s">%s</A>. . . . . . . . . . . %s %s' % (name, name, name, when, size))
    return ("<!DOCTYPE HTML PUBLIC \"-//W3C//DTD HTML 4.01 Transitional//EN\">\n<HTML><HEAD><TITLE>\nFTP Directory: "
            "ftp://ftp.ncbi.nlm.nih.gov/blast/db/\n</TITLE></HEAD><BODY>\n<H2>\nFTP Directory: "
            "<A HREF=\"/\">ftp://ftp.ncbi.nlm.nih.gov</A>/<A HREF=\"/blast/\">blast</A>/<A HREF=\"/blast/db/\">db</A>/</H2>\n"
            "<PRE>\n%s\n</PRE>\n<HR noshade size=\"1px\">\n<ADDRESS>\nGenerated by Squid (stand-in) %s\n</ADDRESS></BODY></HTML>\n"
            % ("\n".join(rows), time.strftime("%a, %d %b %Y %H:%M:%S GMT", time.gmtime())))


def make_archives(here):
    """pdbnt.tar.gz and pdbaa.tar.gz: BLAST databases (the files formatdb writes) of the FASTA files,
    each sequence twelve times, so that an archive is big enough for its download to show progress."""
    os.makedirs(ARCHIVES, exist_ok=True)
    for name, kind, fasta in (("pdbnt", "nucl", "dna.fasta"), ("pdbaa", "prot", "protein.fasta")):
        folder = tempfile.mkdtemp()
        with open(os.path.join(here, fasta)) as f, open(os.path.join(folder, fasta), "w") as g:
            g.write(re.sub(r"(?m)^>gi\|\d+\|", ">", f.read()) * 12)
        subprocess.run(["makeblastdb", "-in", fasta, "-dbtype", kind, "-blastdb_version", "4", "-out", name,
                        "-title", name], cwd=folder, check=True, capture_output=True)
        with tarfile.open(os.path.join(ARCHIVES, name + ".tar.gz"), "w:gz", compresslevel=0) as tar:
            for f in sorted(os.listdir(folder)):
                if f.startswith(name + ".") and not f.endswith("og"):
                    tar.add(os.path.join(folder, f), f)


class Proxy(BaseHTTPRequestHandler):
    protocol_version = "HTTP/1.1"

    def reply(self, code, data, ctype="text/html", slow=False):
        """slow: a download comes in pieces, as over a real line, so that its progress shows."""
        data = data if isinstance(data, bytes) else data.encode()
        self.send_response(code)
        self.send_header("Content-Type", ctype)
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        piece = 1024 if slow else max(1, len(data))
        for i in range(0, len(data), piece):
            self.wfile.write(data[i:i + piece])
            self.wfile.flush()
            if slow:
                time.sleep(0.05)

    def handle_one(self):
        url = urlsplit(self.path)
        body = self.rfile.read(int(self.headers.get("Content-Length") or 0))
        if url.scheme == "http" and url.hostname == "www.ncbi.nlm.nih.gov" and url.path == "/blast/Blast.cgi":
            form = parse_qs(body.decode() if body else url.query, keep_blank_values=True)
            return self.reply(200, ncbi(form))
        if url.scheme == "http" and url.hostname == "www.ebi.ac.uk" and url.path == "/cgi-bin/webservices/WSWUBlast":
            try:
                return self.reply(200, SOAP % ebi(body), "text/xml; charset=utf-8")
            except Exception as e:
                fault = ("<soap:Fault><faultcode>soap:Server</faultcode><faultstring>%s</faultstring></soap:Fault>"
                         % html.escape(str(e)))
                return self.reply(500, SOAP % fault, "text/xml; charset=utf-8")
        if url.scheme == "ftp" and url.hostname == "ftp.ncbi.nlm.nih.gov" and url.path.startswith("/blast/db/"):
            name = url.path[len("/blast/db/"):]
            if name == "":
                return self.reply(200, ftp_listing())
            if "/" not in name and os.path.isfile(os.path.join(ARCHIVES, name)):
                with open(os.path.join(ARCHIVES, name), "rb") as f:
                    return self.reply(200, f.read(), "application/x-gzip", slow=True)
            return self.reply(404, "Not found\n")
        self.reply(403, "Refused by the stand-in: %s cannot be reached from here.\n" % html.escape(url.hostname or self.path))

    do_GET = do_POST = handle_one

    def log_message(self, *args):
        pass


if __name__ == "__main__":
    here = os.path.dirname(os.path.abspath(__file__))
    for db, kind, fasta in ((DNA_DB, "nucl", "dna.fasta"), (PROTEIN_DB, "prot", "protein.fasta")):
        subprocess.run(["makeblastdb", "-in", os.path.join(here, fasta), "-dbtype", kind, "-parse_seqids", "-out", db,
                        "-title", "Stand-in " + fasta],
                       check=True, capture_output=True)
    make_archives(here)
    server = ThreadingHTTPServer(("127.0.0.1", 0), Proxy)
    with open(sys.argv[1], "w") as f:
        f.write(str(server.server_address[1]))
    server.serve_forever()
