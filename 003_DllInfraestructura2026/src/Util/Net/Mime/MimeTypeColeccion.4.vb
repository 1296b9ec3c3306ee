Imports System.Globalization
Imports System.IO
Imports System.Reflection

Namespace Util.Net.Mime
    Partial Public Class MimeTypeColeccion
        Inherits List(Of MimeTypeVO)
        Implements IDisposable

        ''' <summary>
        ''' Several extensions appear more than once with different types, for example ".c" as
        ''' text/plain and text/c, ".h" as text/plain and text/h, and ".js" twelve times. Each line
        ''' is its own entry, and a lookup returns all of them in the order they are listed here.
        ''' </summary>
        Private Sub CargaText()
            ' Each line in this first block passes a bare subtype name, padded with one space on
            ' each side, as the first argument, and the full text type, padded the same way, as
            ' the second. BuscarTiposMime compares a stored Extension without trimming it against
            ' a dot-prefixed, uppercased request. Whether a lookup such as "css" finds this entry
            ' therefore depends on the exact Extension value that AddLocal keeps for " css ".
            Me.AddLocal(" 1d-interleaved-parityfec ", " text/1d-interleaved-parityfec ")
            Me.AddLocal(" cache-manifest ", " text/cache-manifest ")
            Me.AddLocal(" calendar ", " text/calendar ")
            Me.AddLocal(" cql ", " text/cql ")
            Me.AddLocal(" cql-expression ", " text/cql-expression ")
            Me.AddLocal(" cql-identifier ", " text/cql-identifier ")
            Me.AddLocal(" css ", " text/css ")
            Me.AddLocal(" csv ", " text/csv ")
            Me.AddLocal(" csv-schema ", " text/csv-schema ")
            ' The first argument holds a note after the subtype name, and the whole string is
            ' passed as one value. An entry can match only a request that normalises to that same
            ' full text, not a plain "directory".
            Me.AddLocal(" directory - DEPRECATED by RFC6350 ", " text/directory ")
            Me.AddLocal(" dns ", " text/dns ")
            Me.AddLocal(" encaprtp ", " text/encaprtp ")
            Me.AddLocal(" enriched ", " text/enriched ")
            Me.AddLocal(" example ", " text/example ")
            Me.AddLocal(" fhirpath ", " text/fhirpath ")
            Me.AddLocal(" flexfec ", " text/flexfec ")
            Me.AddLocal(" fwdred ", " text/fwdred ")
            Me.AddLocal(" gff3 ", " text/gff3 ")
            Me.AddLocal(" grammar-ref-list ", " text/grammar-ref-list ")
            ' This entry is separate from the "html" entry further down, which maps to
            ' text/html-sandboxed. A lookup that matches both returns this text/html entry first,
            ' because it is registered earlier.
            Me.AddLocal(" html ", " text/html ")
            Me.AddLocal(" jcr-cnd ", " text/jcr-cnd ")
            Me.AddLocal(" markdown ", " text/markdown ")
            Me.AddLocal(" mizar ", " text/mizar ")
            Me.AddLocal(" n3 ", " text/n3 ")
            Me.AddLocal(" parameters ", " text/parameters ")
            Me.AddLocal(" parityfec ", " text/parityfec ")
            ' This is the padded-name entry for text/plain. It is independent of the many dotted
            ' extensions below that also map to text/plain, and it does not affect their results.
            Me.AddLocal(" plain ", " text/plain ")
            Me.AddLocal(" provenance-notation ", " text/provenance-notation ")
            Me.AddLocal(" prs.fallenstein.rst ", " text/prs.fallenstein.rst ")
            Me.AddLocal(" prs.lines.tag ", " text/prs.lines.tag ")
            Me.AddLocal(" prs.prop.logic ", " text/prs.prop.logic ")
            Me.AddLocal(" raptorfec ", " text/raptorfec ")
            ' The subtype keeps its capital letters here. Case makes no difference to a match,
            ' because BuscarTiposMime uppercases both the request and the stored Extension before
            ' comparing them.
            Me.AddLocal(" RED ", " text/RED ")
            Me.AddLocal(" rfc822-headers ", " text/rfc822-headers ")
            Me.AddLocal(" richtext ", " text/richtext ")
            Me.AddLocal(" rtf ", " text/rtf ")
            Me.AddLocal(" rtp-enc-aescm128 ", " text/rtp-enc-aescm128 ")
            Me.AddLocal(" rtploopback ", " text/rtploopback ")
            Me.AddLocal(" rtx ", " text/rtx ")
            Me.AddLocal(" SGML ", " text/SGML ")
            Me.AddLocal(" shaclc ", " text/shaclc ")
            Me.AddLocal(" shex ", " text/shex ")
            Me.AddLocal(" spdx ", " text/spdx ")
            Me.AddLocal(" strings ", " text/strings ")
            Me.AddLocal(" t140 ", " text/t140 ")
            Me.AddLocal(" tab-separated-values ", " text/tab-separated-values ")
            Me.AddLocal(" troff ", " text/troff ")
            Me.AddLocal(" turtle ", " text/turtle ")
            Me.AddLocal(" ulpfec ", " text/ulpfec ")
            Me.AddLocal(" uri-list ", " text/uri-list ")
            Me.AddLocal(" vcard ", " text/vcard ")
            Me.AddLocal(" vnd.a ", " text/vnd.a ")
            Me.AddLocal(" vnd.abc ", " text/vnd.abc ")
            Me.AddLocal(" vnd.ascii-art ", " text/vnd.ascii-art ")
            Me.AddLocal(" vnd.curl ", " text/vnd.curl ")
            Me.AddLocal(" vnd.debian.copyright ", " text/vnd.debian.copyright ")
            Me.AddLocal(" vnd.DMClientScript ", " text/vnd.DMClientScript ")
            Me.AddLocal(" vnd.dvb.subtitle ", " text/vnd.dvb.subtitle ")
            Me.AddLocal(" vnd.esmertec.theme-descriptor ", " text/vnd.esmertec.theme-descriptor ")
            Me.AddLocal(" vnd.ficlab.flt ", " text/vnd.ficlab.flt ")
            Me.AddLocal(" vnd.fly ", " text/vnd.fly ")
            Me.AddLocal(" vnd.fmi.flexstor ", " text/vnd.fmi.flexstor ")
            Me.AddLocal(" vnd.gml ", " text/vnd.gml ")
            Me.AddLocal(" vnd.graphviz ", " text/vnd.graphviz ")
            Me.AddLocal(" vnd.hans ", " text/vnd.hans ")
            Me.AddLocal(" vnd.hgl ", " text/vnd.hgl ")
            Me.AddLocal(" vnd.in3d.3dml ", " text/vnd.in3d.3dml ")
            Me.AddLocal(" vnd.in3d.spot ", " text/vnd.in3d.spot ")
            Me.AddLocal(" vnd.IPTC.NewsML ", " text/vnd.IPTC.NewsML ")
            Me.AddLocal(" vnd.IPTC.NITF ", " text/vnd.IPTC.NITF ")
            Me.AddLocal(" vnd.latex-z ", " text/vnd.latex-z ")
            Me.AddLocal(" vnd.motorola.reflex ", " text/vnd.motorola.reflex ")
            Me.AddLocal(" vnd.ms-mediapackage ", " text/vnd.ms-mediapackage ")
            Me.AddLocal(" vnd.net2phone.commcenter.command ", " text/vnd.net2phone.commcenter.command ")
            Me.AddLocal(" vnd.radisys.msml-basic-layout ", " text/vnd.radisys.msml-basic-layout ")
            Me.AddLocal(" vnd.senx.warpscript ", " text/vnd.senx.warpscript ")
            Me.AddLocal(" vnd.sun.j2me.app-descriptor ", " text/vnd.sun.j2me.app-descriptor ")
            Me.AddLocal(" vnd.sosi ", " text/vnd.sosi ")
            Me.AddLocal(" vnd.trolltech.linguist ", " text/vnd.trolltech.linguist ")
            Me.AddLocal(" vnd.wap.si ", " text/vnd.wap.si ")
            Me.AddLocal(" vnd.wap.sl ", " text/vnd.wap.sl ")
            Me.AddLocal(" vnd.wap.wml ", " text/vnd.wap.wml ")
            Me.AddLocal(" vnd.wap.wmlscript ", " text/vnd.wap.wmlscript ")
            Me.AddLocal(" vtt ", " text/vtt ")
            Me.AddLocal(" xml ", " text/xml ")
            Me.AddLocal(" xml-external-parsed-entity ", " text/xml-external-parsed-entity ")
            ' From this line the first arguments are real file extensions, some written without a
            ' dot ("asp", "cc") and some with one (".c", ".txt"). ControlExtension always puts a
            ' dot on the request, but BuscarTiposMime adds no dot to the stored value. So an
            ' undotted entry can match only if the value AddLocal stores carries the dot.
            Me.AddLocal("asp", "text/asp")
            Me.AddLocal("acgi", "text/html")
            Me.AddLocal("htm", "text/html")
            ' "html" is given text/html-sandboxed here, while "htm", "htx" and "shtm" nearby get
            ' text/html. The padded " html " above is a different string again, so these are
            ' distinct keys.
            Me.AddLocal("html", "text/html-sandboxed")
            Me.AddLocal("htx", "text/html")
            ' "shtm" is registered again below as text/server-parsed-html. Both entries exist, and
            ' this text/html one is listed first.
            Me.AddLocal("shtm", "text/html")
            Me.AddLocal("mcf", "text/mcf")
            Me.AddLocal("pas", "text/pascal")
            ' ".c" gets text/plain here and text/c further down. A ".c" lookup returns text/plain
            ' first, because this line runs earlier in CargaText.
            Me.AddLocal(".c", "text/plain")
            Me.AddLocal(".c++", "text/plain")
            ' This key is written without a dot, while a dotted ".cc" is added later with text/c.
            ' The two strings differ, so whether both answer a "cc" request depends on how each is
            ' stored.
            Me.AddLocal("cc", "text/plain")
            Me.AddLocal("com", "text/plain")
            Me.AddLocal("conf", "text/plain")
            Me.AddLocal("cxx", "text/plain")
            Me.AddLocal("def", "text/plain")
            ' ".f90" and ".for" appear again below with text/fortran, so each lookup yields
            ' text/plain first and text/fortran second.
            Me.AddLocal(".f90", "text/plain")
            Me.AddLocal(".for", "text/plain")
            Me.AddLocal(".g", "text/plain")
            ' ".h" and ".hh" are repeated below as text/h. Results come back in this order:
            ' text/plain, then text/h.
            Me.AddLocal(".h", "text/plain")
            Me.AddLocal(".hh", "text/plain")
            Me.AddLocal(".idc", "text/plain")
            ' ".jav" and ".java" are repeated below as text/java-source, after these text/plain
            ' entries.
            Me.AddLocal(".jav", "text/plain")
            Me.AddLocal(".java", "text/plain")
            Me.AddLocal(".list", "text/plain")
            Me.AddLocal(".log", "text/plain")
            Me.AddLocal(".lst", "text/plain")
            ' ".m" is repeated below as text/m, so a lookup returns two entries with text/plain
            ' first.
            Me.AddLocal(".m", "text/plain")
            Me.AddLocal(".mar", "text/plain")
            ' ".pl" here is dotted and maps to text/plain, while "pl" below has no dot and maps to
            ' text/script.perl. Both normalise to the same request ".pl", so their stored forms
            ' decide which of them match.
            Me.AddLocal(".pl", "text/plain")
            Me.AddLocal(".sdml", "text/plain")
            Me.AddLocal(".text", "text/plain")
            Me.AddLocal(".txt", "text/plain")
            ' Four extensions share text/richtext here. ".rtx" is also a different string from the
            ' padded " rtx " subtype entry above.
            Me.AddLocal(".rt", "text/richtext")
            Me.AddLocal(".rtf", "text/richtext")
            Me.AddLocal(".rtx", "text/richtext")
            Me.AddLocal(".wsc", "text/richtext")
            Me.AddLocal(".tsv", "text/tab-separated-values")
            Me.AddLocal(".uni", "text/uri-list")
            Me.AddLocal(".unis", "text/uri-list")
            Me.AddLocal(".uri", "text/uri-list")
            Me.AddLocal(".uris", "text/uri-list")
            ' The type string here starts with a space, unlike its undotted neighbours, and it is
            ' passed exactly as written.
            Me.AddLocal("flx", " text/vnd.fmi.flexstor")
            ' ".rt" was already registered above as text/richtext. This line adds a second entry
            ' for the same extension, so a lookup for ".rt" returns both.
            Me.AddLocal(".rt", "text/vnd.rn-realtext")
            Me.AddLocal(".wml", "text/vnd.wap.wml")
            Me.AddLocal(".wmls", "text/vnd.wap.wmlscript")
            Me.AddLocal(".htt", "text/webviewhtml")
            Me.AddLocal(".asm", "text/asm")
            Me.AddLocal(".s", "text/asm")
            Me.AddLocal("aip", "text/audiosoft-intra")
            ' These text/c entries follow the text/plain ones for ".c" and ".cc" in list order.
            ' ".ccp" appears only here.
            Me.AddLocal(".c", "text/c")
            Me.AddLocal(".cc", "text/c")
            Me.AddLocal(".ccp", "text/c")
            Me.AddLocal(".htc", "text/component")
            ' ".f" and ".f77" have a single entry each. ".f90" and ".for" get their second entry
            ' on the lines that follow.
            Me.AddLocal(".f", "text/fortran")
            Me.AddLocal(".f77", "text/fortran")
            Me.AddLocal(".f90", "text/fortran")
            Me.AddLocal(".for", "text/fortran")
            Me.AddLocal(".h", "text/h")
            Me.AddLocal(".hh", "text/h")
            Me.AddLocal(".jav", "text/java-source")
            Me.AddLocal(".java", "text/java-source")
            Me.AddLocal(".lsx", "text/la-asf")
            Me.AddLocal(".m", "text/m")
            Me.AddLocal(".p", "text/pascal")
            ' The script entries use undotted keys. Each maps to a text/script subtype given as a
            ' plain string.
            Me.AddLocal("hlb", "text/script")
            Me.AddLocal("csh", "text/script")
            Me.AddLocal("el", "text/script.elisp")
            ' "scm" is registered twice in this loader, first as text/script.guile and below as
            ' text/script.scheme. A matching lookup returns guile first. The video loader adds
            ' ".scm " as well, a different string with a dot and a trailing space.
            Me.AddLocal("scm", "text/script.guile")
            Me.AddLocal("ksh", "text/script.ksh")
            Me.AddLocal("lsp", "text/script.lsp")
            Me.AddLocal("pl", "text/script.perl")
            Me.AddLocal("pm", "text/script.perl-module")
            Me.AddLocal("py", "text/script.phyton")
            Me.AddLocal("rexx", "text/script.rexx")
            Me.AddLocal("scm", "text/script.scheme")
            Me.AddLocal("sh", "text/script.sh")
            Me.AddLocal("tcl", "text/script.tcl")
            Me.AddLocal("tcsh", "text/script.tcsh")
            Me.AddLocal("zsh", "text/script.zsh")
            ' This is the second "shtm" entry. A lookup for it yields text/html from the earlier
            ' line, then text/server-parsed-html.
            Me.AddLocal("shtm", "text/server-parsed-html")
            Me.AddLocal("ssi", "text/server-parsed-html")
            Me.AddLocal("etx", "text/setext")
            Me.AddLocal("sgm", "text/sgml")
            Me.AddLocal("spc", "text/speech")
            Me.AddLocal("talk", "text/speech")
            Me.AddLocal("uil", "text/uil")
            Me.AddLocal("uu", "text/uuencode")
            Me.AddLocal("uue", "text/uuencode")
            Me.AddLocal("vcs", "text/vcalendar")
            ' A ".js" lookup returns these twelve entries in this order, so a caller taking only
            ' the first result gets the ecmascript entry.
            Me.AddLocal(".js", "text/ecmascript      ")
            ' Every ".js" type string carries trailing spaces so that the calls line up. The
            ' padding is part of the argument, so any exact comparison against the stored type
            ' text meets whatever padding AddLocal keeps.
            Me.AddLocal(".js", "text/javascript      ")
            Me.AddLocal(".js", "text/javascript1.0   ")
            Me.AddLocal(".js", "text/javascript1.1   ")
            Me.AddLocal(".js", "text/javascript1.2   ")
            Me.AddLocal(".js", "text/javascript1.3   ")
            Me.AddLocal(".js", "text/javascript1.4   ")
            Me.AddLocal(".js", "text/javascript1.5   ")
            Me.AddLocal(".js", "text/jscript         ")
            Me.AddLocal(".js", "text/livescript      ")
            Me.AddLocal(".js", "text/x-ecmascript    ")
            Me.AddLocal(".js", "text/x-javascript    ")
        End Sub

        ''' <summary>
        ''' The video list also repeats extensions with different types, for example ".avi", ".mp2",
        ''' ".viv", ".vivo" and ".asx". A lookup returns both types, in the order listed.
        ''' </summary>
        Private Sub CargaVideo()
            ' The video subtype block follows the same pattern as the text one. Here the type
            ' strings have only a trailing space, with no leading one. Several padded names here,
            ' such as " rtx ", " ulpfec " and " 1d-interleaved-parityfec ", are the same
            ' first-argument strings used in CargaText.
            Me.AddLocal(" 1d-interleaved-parityfec ", "video/1d-interleaved-parityfec ")
            Me.AddLocal(" 3gpp ", "video/3gpp ")
            Me.AddLocal(" 3gpp2 ", "video/3gpp2 ")
            Me.AddLocal(" 3gpp-tt ", "video/3gpp-tt ")
            Me.AddLocal(" AV1 ", "video/AV1 ")
            Me.AddLocal(" BMPEG ", "video/BMPEG ")
            Me.AddLocal(" BT656 ", "video/BT656 ")
            Me.AddLocal(" CelB ", "video/CelB ")
            Me.AddLocal(" DV ", "video/DV ")
            Me.AddLocal(" encaprtp ", "video/encaprtp ")
            Me.AddLocal(" example ", "video/example ")
            Me.AddLocal(" FFV1 ", "video/FFV1 ")
            Me.AddLocal(" flexfec ", "video/flexfec ")
            Me.AddLocal(" H261 ", "video/H261 ")
            Me.AddLocal(" H263 ", "video/H263 ")
            Me.AddLocal(" H263-1998 ", "video/H263-1998 ")
            Me.AddLocal(" H263-2000 ", "video/H263-2000 ")
            Me.AddLocal(" H264 ", "video/H264 ")
            Me.AddLocal(" H264-RCDO ", "video/H264-RCDO ")
            Me.AddLocal(" H264-SVC ", "video/H264-SVC ")
            Me.AddLocal(" H265 ", "video/H265 ")
            Me.AddLocal(" iso.segment ", "video/iso.segment ")
            Me.AddLocal(" JPEG ", "video/JPEG ")
            Me.AddLocal(" jpeg2000 ", "video/jpeg2000 ")
            Me.AddLocal(" jxsv ", "video/jxsv ")
            Me.AddLocal(" mj2 ", "video/mj2 ")
            Me.AddLocal(" MP1S ", "video/MP1S ")
            Me.AddLocal(" MP2P ", "video/MP2P ")
            Me.AddLocal(" MP2T ", "video/MP2T ")
            Me.AddLocal(" mp4 ", "video/mp4 ")
            Me.AddLocal(" MP4V-ES ", "video/MP4V-ES ")
            Me.AddLocal(" MPV ", "video/MPV ")
            Me.AddLocal(" mpeg ", "video/mpeg ")
            Me.AddLocal(" mpeg4-generic ", "video/mpeg4-generic ")
            Me.AddLocal(" nv ", "video/nv ")
            Me.AddLocal(" ogg ", "video/ogg ")
            Me.AddLocal(" parityfec ", "video/parityfec ")
            Me.AddLocal(" pointer ", "video/pointer ")
            Me.AddLocal(" quicktime ", "video/quicktime ")
            Me.AddLocal(" raptorfec ", "video/raptorfec ")
            Me.AddLocal(" raw ", "video/raw ")
            Me.AddLocal(" rtp-enc-aescm128 ", "video/rtp-enc-aescm128 ")
            Me.AddLocal(" rtploopback ", "video/rtploopback ")
            Me.AddLocal(" rtx ", "video/rtx ")
            Me.AddLocal(" scip ", "video/scip ")
            Me.AddLocal(" smpte291 ", "video/smpte291 ")
            Me.AddLocal(" SMPTE292M ", "video/SMPTE292M ")
            Me.AddLocal(" ulpfec ", "video/ulpfec ")
            Me.AddLocal(" vc1 ", "video/vc1 ")
            Me.AddLocal(" vc2 ", "video/vc2 ")
            Me.AddLocal(" vnd.CCTV ", "video/vnd.CCTV ")
            Me.AddLocal(" vnd.dece.hd ", "video/vnd.dece.hd ")
            Me.AddLocal(" vnd.dece.mobile ", "video/vnd.dece.mobile ")
            Me.AddLocal(" vnd.dece.mp4 ", "video/vnd.dece.mp4 ")
            Me.AddLocal(" vnd.dece.pd ", "video/vnd.dece.pd ")
            Me.AddLocal(" vnd.dece.sd ", "video/vnd.dece.sd ")
            Me.AddLocal(" vnd.dece.video ", "video/vnd.dece.video ")
            Me.AddLocal(" vnd.directv.mpeg ", "video/vnd.directv.mpeg ")
            Me.AddLocal(" vnd.directv.mpeg-tts ", "video/vnd.directv.mpeg-tts ")
            Me.AddLocal(" vnd.dlna.mpeg-tts ", "video/vnd.dlna.mpeg-tts ")
            Me.AddLocal(" vnd.dvb.file ", "video/vnd.dvb.file ")
            Me.AddLocal(" vnd.fvt ", "video/vnd.fvt ")
            Me.AddLocal(" vnd.hns.video ", "video/vnd.hns.video ")
            Me.AddLocal(" vnd.iptvforum.1dparityfec-1010 ", "video/vnd.iptvforum.1dparityfec-1010 ")
            Me.AddLocal(" vnd.iptvforum.1dparityfec-2005 ", "video/vnd.iptvforum.1dparityfec-2005 ")
            Me.AddLocal(" vnd.iptvforum.2dparityfec-1010 ", "video/vnd.iptvforum.2dparityfec-1010 ")
            Me.AddLocal(" vnd.iptvforum.2dparityfec-2005 ", "video/vnd.iptvforum.2dparityfec-2005 ")
            Me.AddLocal(" vnd.iptvforum.ttsavc ", "video/vnd.iptvforum.ttsavc ")
            Me.AddLocal(" vnd.iptvforum.ttsmpeg2 ", "video/vnd.iptvforum.ttsmpeg2 ")
            Me.AddLocal(" vnd.motorola.video ", "video/vnd.motorola.video ")
            Me.AddLocal(" vnd.motorola.videop ", "video/vnd.motorola.videop ")
            Me.AddLocal(" vnd.mpegurl ", "video/vnd.mpegurl ")
            Me.AddLocal(" vnd.ms-playready.media.pyv ", "video/vnd.ms-playready.media.pyv ")
            ' This type string has no trailing space, unlike the lines around it, so its stored
            ' text differs in shape from its neighbours.
            Me.AddLocal(" vnd.nokia.interleaved-multimedia ", "video/vnd.nokia.interleaved-multimedia")
            Me.AddLocal(" vnd.nokia.mp4vr ", "video/vnd.nokia.mp4vr ")
            Me.AddLocal(" vnd.nokia.videovoip ", "video/vnd.nokia.videovoip ")
            Me.AddLocal(" vnd.objectvideo ", "video/vnd.objectvideo ")
            Me.AddLocal(" vnd.radgamettools.bink ", "video/vnd.radgamettools.bink ")
            Me.AddLocal(" vnd.radgamettools.smacker ", "video/vnd.radgamettools.smacker ")
            Me.AddLocal(" vnd.sealed.mpeg1 ", "video/vnd.sealed.mpeg1 ")
            Me.AddLocal(" vnd.sealed.mpeg4 ", "video/vnd.sealed.mpeg4 ")
            Me.AddLocal(" vnd.sealed.swf ", "video/vnd.sealed.swf ")
            Me.AddLocal(" vnd.sealedmedia.softseal.mov ", "video/vnd.sealedmedia.softseal.mov ")
            Me.AddLocal(" vnd.uvvu.mp4 ", "video/vnd.uvvu.mp4 ")
            Me.AddLocal(" vnd.youtube.yt ", "video/vnd.youtube.yt ")
            Me.AddLocal(" vnd.vivo ", "video/vnd.vivo ")
            Me.AddLocal(" VP8 ", "video/VP8 ")
            Me.AddLocal(" VP9 ", "video/VP9 ")
            ' Each extension in this block ends with a space, as in ".afl ". ControlExtension
            ' turns a request "afl" into ".afl" and BuscarTiposMime trims neither side. So a
            ' request matches these entries only if the stored Extension no longer carries that
            ' space.
            Me.AddLocal(".afl ", "video/animaflex")
            ' ".avi " is registered twice. A matching lookup yields video/avi first, then
            ' video/msvideo.
            Me.AddLocal(".avi ", "video/avi")
            Me.AddLocal(".avi ", "video/msvideo")
            Me.AddLocal(".avs ", "video/avs-video")
            Me.AddLocal(".dl ", "video/dl")
            Me.AddLocal(".fli ", "video/fli")
            Me.AddLocal(".gl ", "video/gl")
            Me.AddLocal(".m1v ", "video/mpeg")
            Me.AddLocal(".m2v ", "video/mpeg")
            ' ".mp2 " has two entries, and both come back in this order when the key matches.
            Me.AddLocal(".mp2 ", "video/mpeg")
            Me.AddLocal(".mp2 ", "video/mpeq2a")
            ' ".mp3 " is mapped to a video type here. CargaAudio runs earlier in New, so any entry
            ' that loader registers under the same key is placed ahead of this one in the results.
            Me.AddLocal(".mp3 ", "video/mpeg")
            Me.AddLocal(".mpa ", "video/mpeg")
            Me.AddLocal(".mpe ", "video/mpeg")
            Me.AddLocal(".mpg ", "video/mpeg")
            Me.AddLocal(".moov ", "video/quicktime")
            Me.AddLocal(".mov ", "video/quicktime")
            Me.AddLocal(".qt ", "video/quicktime")
            Me.AddLocal(".vdo ", "video/vdo")
            Me.AddLocal(".viv ", "video/vivo")
            ' ".vid " sits between the two ".viv " lines but is a different key. The ".viv "
            ' results are still video/vivo followed by video/vnd.vivo.
            Me.AddLocal(".vid ", "video/(indefinido)")
            Me.AddLocal(".viv ", "video/vnd.vivo")
            Me.AddLocal(".vivo ", "video/vivo")
            Me.AddLocal(".vivo ", "video/vnd.vivo")
            Me.AddLocal(".rv ", "video/vnd.rn-realvideo")
            Me.AddLocal(".vos ", "video/vosaic")
            Me.AddLocal(".xdr ", "video/amt-demorun")
            Me.AddLocal(".xsr ", "video/amt-showrun")
            Me.AddLocal(".fmf ", "video/atomic3d-feature")
            Me.AddLocal(".dif ", "video/dv")
            Me.AddLocal(".dv ", "video/dv")
            Me.AddLocal(".isu ", "video/isvideo")
            Me.AddLocal(".mjpg ", "video/motion-jpeg")
            Me.AddLocal(".asf ", "video/ms-asf")
            ' ".asx " has two entries. ".asf " shares the first type, video/ms-asf, but has only
            ' one entry of its own.
            Me.AddLocal(".asx ", "video/ms-asf")
            Me.AddLocal(".asx ", "video/ms-asf-plugin")
            Me.AddLocal(".qtc ", "video/qtc")
            ' This ".scm " key has a dot and a trailing space, so it is a different string from
            ' the "scm" keys added in CargaText.
            Me.AddLocal(".scm ", "video/scm")
            Me.AddLocal(".movi ", "video/sgi-movie")
            Me.AddLocal(".mv ", "video/sgi-movie")
        End Sub

        ''' <summary>
        ''' Every instance loads the full catalogue. BuscarTiposMime returns matches in list order,
        ''' so the order of these calls decides which type comes first for an extension that more
        ''' than one loader registers.
        ''' </summary>
        Public Sub New()
            ' The loaders run one after another on the list under construction. A caller that gets
            ' an instance through New or CreateNew therefore only ever sees the fully loaded
            ' catalogue.
            Me.CargaApplication()

            Me.CargaAudio()
            Me.CargaFont()
            Me.CargaImage()

            Me.CargaMessage()

            Me.CargaModel()

            Me.CargaMultipart()

            ' CargaText runs before CargaVideo. A padded key that both loaders use, such as " rtx
            ' ", gives its text type before its video type in any lookup that matches it.
            Me.CargaText()

            Me.CargaVideo()
        End Sub

        ''' <summary>
        ''' Each call builds a new, fully loaded collection. Nothing is cached, so every call runs
        ''' all the loaders again.
        ''' </summary>
        Public Shared Function CreateNew() As MimeTypeColeccion
            ' The caller receives the only reference to the new collection. Because the class
            ' implements IDisposable, the caller also takes responsibility for disposing of it.
            Dim ls As New MimeTypeColeccion()

            Return ls
        End Function

        ''' <summary>
        ''' Metodo que da formato o controla la extensiones recibida.
        ''' las extensiones estan formateadas con un punto al principio. Por ejemplo: .pdf .xml etc
        ''' Este metodo comprueba si tiene el valor del punto al principio de la cadena. Si no dispone del punto
        ''' lo añade. Además, comprueba que la cadena tenga valor, si no es asi, dispara una excepcion
        ''' </summary>
        ''' <param name="paramExtension">Extension de fichero</param>
        ''' <returns>Extensión con punto</returns>
        ''' <exception cref="MimeTypeException">cadena NULL</exception>
        Friend Function ControlExtension(paramExtension As String) As String
            ' Nothing, empty and whitespace-only input all stop here with
            ' TipoProblemaE.ExtensionConValorNull. Any other string goes on to normalisation, even
            ' one with surrounding spaces.
            If (String.IsNullOrWhiteSpace(paramExtension) = True) Then
                ' The report text is built in full before anything is thrown. It becomes both the
                ' outer message and the message of the inner ArgumentException.
                Dim str As String
                Using ls As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    ls.WriteLine("")
                    ls.Write("ERROR EN:")
                    ' GetCurrentMethod is evaluated inside this method, so the module, type and
                    ' method written here always identify ControlExtension. That holds even when
                    ' the call comes from BuscarTiposMime.
                    ls.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                    ls.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                    ls.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                    ls.WriteLine(".")
                    ' The timestamp is formatted through the writer's current culture, so its date
                    ' format follows the machine settings.
                    ls.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                    ls.WriteLine("DESCRIPCION  : ")
                    ls.WriteLine("Proceso que calcula un valor Mime correspondiente a una extensión")
                    ls.WriteLine("Control de que la extension sea valida: ")
                    ls.WriteLine("La extension proporcionada tiene un valor NULL, Empty, o WhiteSpace")
                    ls.WriteLine("La regla de negocio, indica que la extension debe existir, y ademas llevar el punto")
                    ls.WriteLine("/Eof ")

                    ' ToString is read before End Using disposes the writer.
                    ls.Flush()
                    str = ls.ToString
                End Using

                ' The ArgumentException names paramExtension as its parameter. A caller inspecting
                ' the inner exception can see which argument was rejected.
                Dim ex As New ArgumentException(str, NameOf(paramExtension))
                ' The inner ArgumentException carries the same report text plus the parameter
                ' name. The TipoProblemaE value is what tells callers which check failed.
                Throw New MimeTypeException(str, ex, MimeTypeException.TipoProblemaE.ExtensionConValorNull)
            End If

            ' Only non-blank input reaches this block, because blank input has already thrown
            ' above. Anything thrown during normalisation is reported through the Catch as
            ' ExcepcionNoControlada.
            Try
                Dim lstr_Ext As String

                lstr_Ext = paramExtension
                ' The Char overload of StartsWith compares ordinally. Only a missing leading dot
                ' is added and every other character is kept. So "pdf" becomes ".pdf", while " pdf
                ' " becomes ". pdf " because its first character is a space, not a dot.
                If (Not lstr_Ext.StartsWith("."c)) Then
                    ' Example: "xml" becomes ".xml", while ".xml" is left unchanged. A value that
                    ' already starts with a dot never receives a second one.
                    lstr_Ext = "." & lstr_Ext
                End If

                ' Lowercasing uses the invariant culture, so the same input gives the same key
                ' under every culture, including those with special casing rules.
                lstr_Ext = lstr_Ext.ToLowerInvariant()
                ' The result is lowercase. BuscarTiposMime uppercases it again before comparing,
                ' so the case chosen here does not affect matching.
                Return lstr_Ext
            Catch ex As Exception
                ' An unexpected failure is turned into a MimeTypeException with
                ' ExcepcionNoControlada. This keeps the exception type the same for callers
                ' whatever went wrong.
                Dim descripcion As String
                Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("")
                    sw.Write("ERROR EN:")
                    sw.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                    sw.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine(".")
                    sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                    sw.WriteLine("DESCRIPCION  : ")
                    sw.WriteLine("Proceso que calcula un valor Mime correspondiente a una extensión")
                    sw.WriteLine("Control de que la extension sea valida: ")
                    sw.WriteLine("Error no previsto")
                    sw.WriteLine("----")
                    sw.WriteLine("Valores de trabajo de la clase")
                    If (String.IsNullOrWhiteSpace(paramExtension) = True) Then
                        sw.WriteLine("Extension tratada [{0}]", "¡PROBLEMA! Tiene un valor NULL")
                    Else
                        sw.WriteLine("Extension tratada [{0}]", paramExtension)
                    End If
                    sw.WriteLine("----")
                    sw.WriteLine("Mensaje de error del sistema:")
                    If (ex Is Nothing) Then
                        sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If (ex.GetType() Is Nothing) Then
                            sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            ' The exception's type and message are copied into the report text as
                            ' strings. The report therefore describes the failure even though the
                            ' inner exception built below is a new ArgumentException.
                            sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                        End If

                        sw.WriteLine("Message: [{0}]", ex.Message)
                    End If

                    sw.WriteLine("/ Eof")

                    sw.Flush()
                    descripcion = sw.ToString
                End Using
                ' The new ArgumentException carries the report text and the parameter name. The
                ' outer MimeTypeException supplies the ExcepcionNoControlada code.
                Dim originalException As New ArgumentException(descripcion, NameOf(paramExtension))
                Throw New MimeTypeException(descripcion, originalException, MimeTypeException.TipoProblemaE.ExcepcionNoControlada)

            End Try
        End Function

        ''' <summary>
        ''' Returns every catalogue entry whose stored Extension matches the requested extension,
        ''' ignoring case. The request is first checked for blank input, then given a leading dot
        ''' and lowercased by ControlExtension, then uppercased for an ordinal comparison against
        ''' each entry. A request with no match yields an empty list, and any failure surfaces as
        ''' MimeTypeException.
        ''' </summary>
        Friend Function BuscarTiposMime(paramExtension As String) As List(Of MimeTypeVO)
            ' This guard runs before ControlExtension. Blank input is therefore reported as
            ' CadenaMimeBuscadaNull rather than ExtensionConValorNull, and callers that switch on
            ' TipoProblemaE see that code for this method.
            If (String.IsNullOrWhiteSpace(paramExtension) = True) Then
                Dim str As String
                Using ls As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    ls.WriteLine("")
                    ls.Write("ERROR EN:")
                    ls.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                    ls.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                    ls.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                    ls.WriteLine(".")
                    ' As in ControlExtension, the UTC timestamp is formatted through the current
                    ' culture, so its appearance varies with machine settings.
                    ls.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                    ls.WriteLine("DESCRIPCION  : ")
                    ls.WriteLine("Proceso para buscar las extensiones que corresponden a un valor Mime")
                    ls.WriteLine("La cadena que corresponde a la extensión tiene un valor NULL, Empty, o WhiteSpace")
                    ls.WriteLine("La regla de negocio, indica que la extensión debe existir.")
                    ls.WriteLine("/Eof ")

                    ls.Flush()
                    str = ls.ToString
                End Using
                ' The parameter name is recorded on the inner ArgumentException. The
                ' CadenaMimeBuscadaNull code on the outer exception is what separates this check
                ' from ControlExtension's own blank check.
                Dim ex As New ArgumentException(str, NameOf(paramExtension))
                Throw New MimeTypeException(str, ex, MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNull)
            End If
            Try
                Dim lstr_Ext As String

                ' The dot is added before matching, so "txt" and ".txt" find the same entries.
                lstr_Ext = ControlExtension(paramExtension)
                ' Both the requested and the stored extension are uppercased before an ordinal
                ' String.Equals, so the match ignores case on both sides. Example: "PDF" becomes
                ' ".pdf" in ControlExtension, then ".PDF" here. A stored ".Pdf" also becomes
                ' ".PDF" and matches.
                lstr_Ext = lstr_Ext.ToUpperInvariant()

                ' A new list is built on every call, so callers can add to or remove from the
                ' result without changing the catalogue.
                Dim lst_Objetos As New List(Of MimeTypeVO)

                ' The scan walks the whole catalogue and keeps every match in list order. An
                ' extension registered more than once therefore returns several entries, and a
                ' lookup with no match returns an empty list, not an exception. If another thread
                ' adds or removes entries while this loop runs, List raises
                ' InvalidOperationException, which the Catch below reports as
                ' ExcepcionNoControlada.
                For Each item As MimeTypeVO In Me
                    ' Extension is compared as stored, without trimming, so any whitespace it
                    ' holds is part of the key. An entry whose Extension is Nothing throws here,
                    ' and the whole lookup ends through the Catch.
                    Dim lstr_Item As String = item.Extension.ToUpperInvariant()
                    ' The two-argument String.Equals is ordinal. After both sides are uppercased,
                    ' the match is exact character by character, and embedded or trailing spaces
                    ' must agree as well.
                    If (String.Equals(lstr_Ext, lstr_Item) = True) Then lst_Objetos.Add(item)
                Next

                ' The returned list is new, but it holds the same MimeTypeVO instances as the
                ' catalogue. Changing a returned item also changes the entry seen by later
                ' lookups.
                Return lst_Objetos

            Catch ex As Exception
                Dim descripcion As String
                Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("")
                    sw.Write("ERROR EN:")
                    sw.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                    sw.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine(".")
                    sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                    sw.WriteLine("DESCRIPCION  : ")
                    sw.WriteLine("Proceso que calcula un valor Mime correspondiente a una extensión")
                    sw.WriteLine("Error no previsto")
                    sw.WriteLine("----")
                    sw.WriteLine("Valores de trabajo de la clase")
                    If (String.IsNullOrWhiteSpace(paramExtension) = True) Then
                        ' The report writes the raw request as it was received, before the dot and
                        ' case changes, so it shows exactly what the caller passed in.
                        sw.WriteLine("Extension tratada [{0}]", "¡PROBLEMA! Tiene un valor NULL")
                    Else
                        sw.WriteLine("Extension tratada [{0}]", paramExtension)
                    End If
                    sw.WriteLine("----")
                    sw.WriteLine("Mensaje de error del sistema:")
                    If (ex Is Nothing) Then
                        sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If (ex.GetType() Is Nothing) Then
                            sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                        End If

                        sw.WriteLine("Message: [{0}]", ex.Message)
                    End If

                    sw.WriteLine("/ Eof")

                    sw.Flush()
                    descripcion = sw.ToString
                End Using
                Dim originalException As New ArgumentException(descripcion, NameOf(paramExtension))
                ' Callers can rely on every failure from this method past the blank-input guard
                ' arriving with the ExcepcionNoControlada code.
                Throw New MimeTypeException(descripcion, originalException, MimeTypeException.TipoProblemaE.ExcepcionNoControlada)

            End Try
        End Function


    End Class
End Namespace
