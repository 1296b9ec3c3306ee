Namespace Util.Net.Mime

    Partial Public Class MimeTypeColeccion
        Inherits List(Of MimeTypeVO)
        Implements IDisposable


#Region "Carga de Tipos"

        ''' <summary>
        ''' Loads the audio entries in three runs: registered subtype names first, then file
        ''' extensions with a leading dot, then one extension without a dot. A subtype key is the
        ''' subtype padded with one space on each side, and its type is "audio/" plus the same name
        ''' plus one trailing space. For example, " aac " goes with "audio/aac ". Every call passes
        ''' these exact strings to AddLocal, so matching that ignores the spaces depends on AddLocal
        ''' or the lookup trimming them.
        ''' </summary>
        Private Sub CargaAudio()

            Me.AddLocal(" 1d-interleaved-parityfec ", "audio/1d-interleaved-parityfec ")
            Me.AddLocal(" 32kadpcm ", "audio/32kadpcm ")
            Me.AddLocal(" 3gpp ", "audio/3gpp ")
            Me.AddLocal(" 3gpp2 ", "audio/3gpp2 ")
            Me.AddLocal(" aac ", "audio/aac ")
            Me.AddLocal(" ac3 ", "audio/ac3 ")
            Me.AddLocal(" AMR ", "audio/AMR ")
            Me.AddLocal(" AMR-WB ", "audio/AMR-WB ")
            Me.AddLocal(" amr-wb+ ", "audio/amr-wb+ ")
            Me.AddLocal(" aptx ", "audio/aptx ")
            Me.AddLocal(" asc ", "audio/asc ")
            Me.AddLocal(" ATRAC-ADVANCED-LOSSLESS ", "audio/ATRAC-ADVANCED-LOSSLESS ")
            Me.AddLocal(" ATRAC-X ", "audio/ATRAC-X ")
            Me.AddLocal(" ATRAC3 ", "audio/ATRAC3 ")
            Me.AddLocal(" basic ", "audio/basic ")
            Me.AddLocal(" BV16 ", "audio/BV16 ")
            Me.AddLocal(" BV32 ", "audio/BV32 ")
            Me.AddLocal(" clearmode ", "audio/clearmode ")
            Me.AddLocal(" CN ", "audio/CN ")
            Me.AddLocal(" DAT12 ", "audio/DAT12 ")
            Me.AddLocal(" dls ", "audio/dls ")
            Me.AddLocal(" dsr-es201108 ", "audio/dsr-es201108 ")
            Me.AddLocal(" dsr-es202050 ", "audio/dsr-es202050 ")
            Me.AddLocal(" dsr-es202211 ", "audio/dsr-es202211 ")
            Me.AddLocal(" dsr-es202212 ", "audio/dsr-es202212 ")
            Me.AddLocal(" DV ", "audio/DV ")
            Me.AddLocal(" DVI4 ", "audio/DVI4 ")
            Me.AddLocal(" eac3 ", "audio/eac3 ")
            Me.AddLocal(" encaprtp ", "audio/encaprtp ")
            Me.AddLocal(" EVRC ", "audio/EVRC ")
            Me.AddLocal(" EVRC-QCP ", "audio/EVRC-QCP ")
            Me.AddLocal(" EVRC0 ", "audio/EVRC0 ")
            Me.AddLocal(" EVRC1 ", "audio/EVRC1 ")
            Me.AddLocal(" EVRCB ", "audio/EVRCB ")
            Me.AddLocal(" EVRCB0 ", "audio/EVRCB0 ")
            Me.AddLocal(" EVRCB1 ", "audio/EVRCB1 ")
            Me.AddLocal(" EVRCNW ", "audio/EVRCNW ")
            Me.AddLocal(" EVRCNW0 ", "audio/EVRCNW0 ")
            Me.AddLocal(" EVRCNW1 ", "audio/EVRCNW1 ")
            Me.AddLocal(" EVRCWB ", "audio/EVRCWB ")
            Me.AddLocal(" EVRCWB0 ", "audio/EVRCWB0 ")
            Me.AddLocal(" EVRCWB1 ", "audio/EVRCWB1 ")
            Me.AddLocal(" EVS ", "audio/EVS ")
            ' " example " is also passed by CargaMessage, CargaModel and CargaMultipart with their
            ' own top-level types. The name on its own is therefore shared by four categories, and
            ' only the type string tells them apart.
            Me.AddLocal(" example ", "audio/example ")
            Me.AddLocal(" flexfec ", "audio/flexfec ")
            Me.AddLocal(" fwdred ", "audio/fwdred ")
            Me.AddLocal(" G711-0 ", "audio/G711-0 ")
            Me.AddLocal(" G719 ", "audio/G719 ")
            Me.AddLocal(" G7221 ", "audio/G7221 ")
            Me.AddLocal(" G722 ", "audio/G722 ")
            Me.AddLocal(" G723 ", "audio/G723 ")
            Me.AddLocal(" G726-16 ", "audio/G726-16 ")
            Me.AddLocal(" G726-24 ", "audio/G726-24 ")
            Me.AddLocal(" G726-32 ", "audio/G726-32 ")
            Me.AddLocal(" G726-40 ", "audio/G726-40 ")
            Me.AddLocal(" G728 ", "audio/G728 ")
            Me.AddLocal(" G729 ", "audio/G729 ")
            Me.AddLocal(" G7291 ", "audio/G7291 ")
            Me.AddLocal(" G729D ", "audio/G729D ")
            Me.AddLocal(" G729E ", "audio/G729E ")
            Me.AddLocal(" GSM ", "audio/GSM ")
            Me.AddLocal(" GSM-EFR ", "audio/GSM-EFR ")
            Me.AddLocal(" GSM-HR-08 ", "audio/GSM-HR-08 ")
            Me.AddLocal(" iLBC ", "audio/iLBC ")
            Me.AddLocal(" ip-mr_v2.5 ", "audio/ip-mr_v2.5 ")
            Me.AddLocal(" L8 ", "audio/L8 ")
            Me.AddLocal(" L16 ", "audio/L16 ")
            Me.AddLocal(" L20 ", "audio/L20 ")
            Me.AddLocal(" L24 ", "audio/L24 ")
            Me.AddLocal(" LPC ", "audio/LPC ")
            Me.AddLocal(" MELP ", "audio/MELP ")
            Me.AddLocal(" MELP600 ", "audio/MELP600 ")
            Me.AddLocal(" MELP1200 ", "audio/MELP1200 ")
            Me.AddLocal(" MELP2400 ", "audio/MELP2400 ")
            Me.AddLocal(" mhas ", "audio/mhas ")
            Me.AddLocal(" mobile-xmf ", "audio/mobile-xmf ")
            Me.AddLocal(" MPA ", "audio/MPA ")
            Me.AddLocal(" mp4 ", "audio/mp4 ")
            Me.AddLocal(" MP4A-LATM ", "audio/MP4A-LATM ")
            Me.AddLocal(" mpa-robust ", "audio/mpa-robust ")
            Me.AddLocal(" mpeg ", "audio/mpeg ")
            Me.AddLocal(" mpeg4-generic ", "audio/mpeg4-generic ")
            Me.AddLocal(" ogg ", "audio/ogg ")
            Me.AddLocal(" opus ", "audio/opus ")
            Me.AddLocal(" parityfec ", "audio/parityfec ")
            Me.AddLocal(" PCMA ", "audio/PCMA ")
            Me.AddLocal(" PCMA-WB ", "audio/PCMA-WB ")
            Me.AddLocal(" PCMU ", "audio/PCMU ")
            Me.AddLocal(" PCMU-WB ", "audio/PCMU-WB ")
            Me.AddLocal(" prs.sid ", "audio/prs.sid ")
            Me.AddLocal(" QCELP ", "audio/QCELP ")
            Me.AddLocal(" raptorfec ", "audio/raptorfec ")
            Me.AddLocal(" RED ", "audio/RED ")
            Me.AddLocal(" rtp-enc-aescm128 ", "audio/rtp-enc-aescm128 ")
            Me.AddLocal(" rtploopback ", "audio/rtploopback ")
            Me.AddLocal(" rtp-midi ", "audio/rtp-midi ")
            Me.AddLocal(" rtx ", "audio/rtx ")
            Me.AddLocal(" scip ", "audio/scip ")
            Me.AddLocal(" SMV ", "audio/SMV ")
            Me.AddLocal(" SMV0 ", "audio/SMV0 ")
            Me.AddLocal(" SMV-QCP ", "audio/SMV-QCP ")
            Me.AddLocal(" sofa ", "audio/sofa ")
            Me.AddLocal(" sp-midi ", "audio/sp-midi ")
            Me.AddLocal(" speex ", "audio/speex ")
            Me.AddLocal(" t140c ", "audio/t140c ")
            Me.AddLocal(" t38 ", "audio/t38 ")
            Me.AddLocal(" telephone-event ", "audio/telephone-event ")
            Me.AddLocal(" TETRA_ACELP ", "audio/TETRA_ACELP ")
            Me.AddLocal(" TETRA_ACELP_BB ", "audio/TETRA_ACELP_BB ")
            Me.AddLocal(" tone ", "audio/tone ")
            Me.AddLocal(" TSVCIS ", "audio/TSVCIS ")
            Me.AddLocal(" UEMCLIP ", "audio/UEMCLIP ")
            Me.AddLocal(" ulpfec ", "audio/ulpfec ")
            Me.AddLocal(" usac ", "audio/usac ")
            Me.AddLocal(" VDVI ", "audio/VDVI ")
            Me.AddLocal(" VMR-WB ", "audio/VMR-WB ")
            Me.AddLocal(" vnd.3gpp.iufp ", "audio/vnd.3gpp.iufp ")
            Me.AddLocal(" vnd.4SB ", "audio/vnd.4SB ")
            Me.AddLocal(" vnd.audiokoz ", "audio/vnd.audiokoz ")
            Me.AddLocal(" vnd.CELP ", "audio/vnd.CELP ")
            Me.AddLocal(" vnd.cisco.nse ", "audio/vnd.cisco.nse ")
            Me.AddLocal(" vnd.cmles.radio-events ", "audio/vnd.cmles.radio-events ")
            Me.AddLocal(" vnd.cns.anp1 ", "audio/vnd.cns.anp1 ")
            Me.AddLocal(" vnd.cns.inf1 ", "audio/vnd.cns.inf1 ")
            Me.AddLocal(" vnd.dece.audio ", "audio/vnd.dece.audio ")
            Me.AddLocal(" vnd.digital-winds ", "audio/vnd.digital-winds ")
            Me.AddLocal(" vnd.dlna.adts ", "audio/vnd.dlna.adts ")
            Me.AddLocal(" vnd.dolby.heaac.1 ", "audio/vnd.dolby.heaac.1 ")
            Me.AddLocal(" vnd.dolby.heaac.2 ", "audio/vnd.dolby.heaac.2 ")
            Me.AddLocal(" vnd.dolby.mlp ", "audio/vnd.dolby.mlp ")
            Me.AddLocal(" vnd.dolby.mps ", "audio/vnd.dolby.mps ")
            Me.AddLocal(" vnd.dolby.pl2 ", "audio/vnd.dolby.pl2 ")
            Me.AddLocal(" vnd.dolby.pl2x ", "audio/vnd.dolby.pl2x ")
            Me.AddLocal(" vnd.dolby.pl2z ", "audio/vnd.dolby.pl2z ")
            Me.AddLocal(" vnd.dolby.pulse.1 ", "audio/vnd.dolby.pulse.1 ")
            Me.AddLocal(" vnd.dra ", "audio/vnd.dra ")
            Me.AddLocal(" vnd.dts ", "audio/vnd.dts ")
            Me.AddLocal(" vnd.dts.hd ", "audio/vnd.dts.hd ")
            Me.AddLocal(" vnd.dts.uhd ", "audio/vnd.dts.uhd ")
            Me.AddLocal(" vnd.dvb.file ", "audio/vnd.dvb.file ")
            Me.AddLocal(" vnd.everad.plj ", "audio/vnd.everad.plj ")
            Me.AddLocal(" vnd.hns.audio ", "audio/vnd.hns.audio ")
            Me.AddLocal(" vnd.lucent.voice ", "audio/vnd.lucent.voice ")
            Me.AddLocal(" vnd.ms-playready.media.pya ", "audio/vnd.ms-playready.media.pya ")
            Me.AddLocal(" vnd.nokia.mobile-xmf ", "audio/vnd.nokia.mobile-xmf ")
            Me.AddLocal(" vnd.nortel.vbk ", "audio/vnd.nortel.vbk ")
            Me.AddLocal(" vnd.nuera.ecelp4800 ", "audio/vnd.nuera.ecelp4800 ")
            Me.AddLocal(" vnd.nuera.ecelp7470 ", "audio/vnd.nuera.ecelp7470 ")
            Me.AddLocal(" vnd.nuera.ecelp9600 ", "audio/vnd.nuera.ecelp9600 ")
            Me.AddLocal(" vnd.octel.sbc ", "audio/vnd.octel.sbc ")
            Me.AddLocal(" vnd.presonus.multitrack ", "audio/vnd.presonus.multitrack ")
            ' This key holds more than the subtype name, so a lookup by the bare " vnd.qcelp "
            ' string does not equal it exactly. The type string is unaffected. The extension
            ' ".qcp" further down maps to the same type.
            Me.AddLocal(" vnd.qcelp - DEPRECATED in favor of audio/qcelp ", "audio/vnd.qcelp ")
            Me.AddLocal(" vnd.rhetorex.32kadpcm ", "audio/vnd.rhetorex.32kadpcm ")
            Me.AddLocal(" vnd.rip ", "audio/vnd.rip ")
            Me.AddLocal(" vnd.sealedmedia.softseal.mpeg ", "audio/vnd.sealedmedia.softseal.mpeg ")
            Me.AddLocal(" vnd.vmx.cvsd ", "audio/vnd.vmx.cvsd ")
            Me.AddLocal(" vorbis ", "audio/vorbis ")
            Me.AddLocal(" vorbis-config ", "audio/vorbis-config ")


            ' Extension keys in this run start with a dot. The image, model and multipart
            ' extension keys do not, so "aif" and ".aif" are different strings to any exact
            ' comparison.
            Me.AddLocal(".aif", "audio/aiff ")
            Me.AddLocal(".aifc", "audio/aiff ")
            Me.AddLocal(".aiff", "audio/aiff ")
            Me.AddLocal(".au", "audio/basic ")
            Me.AddLocal(".snd", "audio/basic ")
            Me.AddLocal(".it", "audio/it ")
            Me.AddLocal(".funk", "audio/make ")
            Me.AddLocal(".my", "audio/make ")
            Me.AddLocal(".pfun", "audio/make ")
            ' ".pfun" was already passed one line up with "audio/make ". The class inherits
            ' List(Of MimeTypeVO), and a List accepts repeated items. Which type a lookup by
            ' ".pfun" returns depends on how AddLocal and the search treat a repeated key, so
            ' reordering these two lines may change the answer.
            Me.AddLocal(".pfun", "audio/make.my.funk ")
            Me.AddLocal(".rmi", "audio/mid ")
            Me.AddLocal(".kar", "audio/midi ")
            Me.AddLocal(".mid", "audio/midi ")
            Me.AddLocal(".midi", "audio/midi ")
            ' ".mid" and ".midi" are passed again here with "audio/mid " after being paired with
            ' "audio/midi " just above. The same ordering concern applies to both pairs.
            Me.AddLocal(".mid", "audio/mid ")
            Me.AddLocal(".midi", "audio/mid ")
            Me.AddLocal(".mod", "audio/mod ")
            Me.AddLocal(".m2a", "audio/mpeg ")
            Me.AddLocal(".mp2", "audio/mpeg ")
            Me.AddLocal(".mpa", "audio/mpeg ")
            Me.AddLocal(".mpg", "audio/mpeg ")
            Me.AddLocal(".mpga", "audio/mpeg ")
            Me.AddLocal(".mp3", "audio/mpeg3 ")
            ' ".MPEG-4" and ".mpeg4" differ in case and in the hyphen. Both are kept, and a
            ' case-insensitive match still sees them as two keys.
            Me.AddLocal(".MPEG-4", "audio/mp4 ")
            Me.AddLocal(".mpeg4", "audio/mp4 ")
            Me.AddLocal(".la", "audio/nspaudio ")
            Me.AddLocal(".lma", "audio/nspaudio ")
            Me.AddLocal(".s3m", "audio/s3m ")
            Me.AddLocal(".tsi", "audio/tsp-audio ")
            Me.AddLocal(".tsp", "audio/tsplayer ")
            Me.AddLocal(".qcp", "audio/vnd.qcelp ")
            Me.AddLocal(".voc", "audio/voc ")
            Me.AddLocal(".vox", "audio/voxware ")
            Me.AddLocal(".wav", "audio/wav ")
            ' ".snd" and ".au" both repeat here. Earlier lines paired them with "audio/basic ";
            ' these lines pair them with "audio/adpcm " and "audio/au ".
            Me.AddLocal(".snd", "audio/adpcm ")
            Me.AddLocal(".au", "audio/au ")
            Me.AddLocal(".gsd", "audio/gsm ")
            Me.AddLocal(".gsm", "audio/gsm ")
            Me.AddLocal(".jam", "audio/jam ")
            Me.AddLocal(".lam", "audio/liveaudio ")
            ' ".Mod" differs from ".mod" only in case, and its type differs from "audio/mod " only
            ' in case. With a case-insensitive comparison the two become a repeated key with two
            ' spellings of one type.
            Me.AddLocal(".Mod", "audio/Mod ")
            Me.AddLocal(".m3u", "audio/mpequrl ")
            Me.AddLocal(".ra", "audio/pn-realaudio ")
            Me.AddLocal(".ram", "audio/pn-realaudio ")
            Me.AddLocal(".rm", "audio/pn-realaudio ")
            Me.AddLocal(".rmm", "audio/pn-realaudio ")
            Me.AddLocal(".rmp", "audio/pn-realaudio ")
            ' ".ra" is passed three times in this run: with "audio/pn-realaudio ", here with
            ' "audio/pn-realaudio-plugin ", and later with "audio/realaudio ". ".rmp" repeats in
            ' the same way, so lookups by these keys are order-dependent.
            Me.AddLocal(".ra", "audio/pn-realaudio-plugin ")
            Me.AddLocal(".rmp", "audio/pn-realaudio-plugin ")
            Me.AddLocal(".rpm", "audio/pn-realaudio-plugin ")
            Me.AddLocal(".sid", "audio/psid ")
            Me.AddLocal(".ra", "audio/realaudio ")
            Me.AddLocal(".vqf", "audio/twinvq ")
            Me.AddLocal(".vqe", "audio/twinvq-plugin ")
            Me.AddLocal(".vql", "audio/twinvq-plugin ")
            Me.AddLocal(".xm", "audio/xm ")

            ' This key has no leading dot, unlike the rest of the extensions above, so it follows
            ' the style used in the image, model and multipart runs.
            Me.AddLocal("mjf", "audio/vnd.audioexplosion.mjuicemediafile ")

        End Sub
        ''' <summary>
        ''' Loads only font subtype names, padded like the audio subtype keys. No dotted extension
        ''' keys are added here, so ".ttf" is not among the strings passed, while " ttf " is.
        ''' </summary>
        Private Sub CargaFont()

            AddLocal(" collection ", "font/collection ")
            AddLocal(" otf ", "font/otf ")
            AddLocal(" sfnt ", "font/sfnt ")
            AddLocal(" ttf ", "font/ttf ")
            AddLocal(" woff ", "font/woff ")
            AddLocal(" woff2 ", "font/woff2 ")

        End Sub
        ''' <summary>
        ''' The padding in the first run differs from the audio and font runs. Here the key has only
        ''' a trailing space, and the type has a space on each side, as in "aces " with " image/aces
        ''' ". The second run, from "bm" on, passes unpadded keys and unpadded types.
        ''' </summary>
        Private Sub CargaImage()
            AddLocal("aces ", " image/aces ")
            AddLocal("avci ", " image/avci ")
            AddLocal("avcs ", " image/avcs ")
            AddLocal("avif ", " image/avif ")
            AddLocal("bmp ", " image/bmp ")
            AddLocal("cgm ", " image/cgm ")
            AddLocal("dicom-rle ", " image/dicom-rle ")
            AddLocal("emf ", " image/emf ")
            AddLocal("example ", " image/example ")
            AddLocal("fits ", " image/fits ")
            AddLocal("g3fax ", " image/g3fax ")
            AddLocal("gif ", " image/gif ")
            AddLocal("heic ", " image/heic ")
            AddLocal("heic-sequence ", " image/heic-sequence ")
            AddLocal("heif ", " image/heif ")
            AddLocal("heif-sequence ", " image/heif-sequence ")
            AddLocal("hej2k ", " image/hej2k ")
            AddLocal("hsj2 ", " image/hsj2 ")
            ' The key "ief " is passed with " image/hsj2 ", and "jls " with " image/ief ". The
            ' unpadded "ief" key further down is passed with "image/ief".
            AddLocal("ief ", " image/hsj2 ")
            AddLocal("jls ", " image/ief ")
            AddLocal("jp2 ", " image/jp2 ")
            ' "jpg " and "jpeg " carry a trailing space. The later "jpg" and "jpeg" keys with
            ' "image/pjpeg" carry none, so these are distinct strings unless spaces are trimmed.
            AddLocal("jpg ", " image/jpeg ")
            AddLocal("jpeg ", " image/jpeg ")
            AddLocal("jph ", " image/jph ")
            AddLocal("jphc ", " image/jphc ")
            AddLocal("jpm ", " image/jpm ")
            AddLocal("jpx ", " image/jpx ")
            AddLocal("jxr ", " image/jxr ")
            AddLocal("jxrA ", " image/jxrA ")
            AddLocal("jxrS ", " image/jxrS ")
            AddLocal("jxs ", " image/jxs ")
            AddLocal("jxsc ", " image/jxsc ")
            AddLocal("jxsi ", " image/jxsi ")
            AddLocal("jxss ", " image/jxss ")
            AddLocal("ktx ", " image/ktx ")
            AddLocal("ktx2 ", " image/ktx2 ")
            AddLocal("naplps ", " image/naplps ")
            AddLocal("png ", " image/png ")
            AddLocal("prs.btif ", " image/prs.btif ")
            AddLocal("prs.pti ", " image/prs.pti ")
            AddLocal("pwg-raster ", " image/pwg-raster ")
            AddLocal("svg+xml ", " image/svg+xml ")
            AddLocal("t38 ", " image/t38 ")
            AddLocal("tiff ", " image/tiff ")
            AddLocal("tiff-fx ", " image/tiff-fx ")
            AddLocal("vnd.adobe.photoshop ", " image/vnd.adobe.photoshop ")
            AddLocal("vnd.airzip.accelerator.azv ", " image/vnd.airzip.accelerator.azv ")
            AddLocal("vnd.cns.inf2 ", " image/vnd.cns.inf2 ")
            AddLocal("vnd.dece.graphic ", " image/vnd.dece.graphic ")
            AddLocal("vnd.djvu ", " image/vnd.djvu ")
            AddLocal("vnd.dwg ", " image/vnd.dwg ")
            AddLocal("vnd.dxf ", " image/vnd.dxf ")
            AddLocal("vnd.dvb.subtitle ", " image/vnd.dvb.subtitle ")
            AddLocal("vnd.fastbidsheet ", " image/vnd.fastbidsheet ")
            AddLocal("vnd.fpx ", " image/vnd.fpx ")
            AddLocal("vnd.fst ", " image/vnd.fst ")
            AddLocal("vnd.fujixerox.edmics-mmr ", " image/vnd.fujixerox.edmics-mmr ")
            AddLocal("vnd.fujixerox.edmics-rlc ", " image/vnd.fujixerox.edmics-rlc ")
            AddLocal("vnd.globalgraphics.pgb ", " image/vnd.globalgraphics.pgb ")
            AddLocal("vnd.microsoft.icon ", " image/vnd.microsoft.icon ")
            AddLocal("vnd.mix ", " image/vnd.mix ")
            AddLocal("vnd.ms-modi ", " image/vnd.ms-modi ")
            AddLocal("vnd.mozilla.apng ", " image/vnd.mozilla.apng ")
            AddLocal("vnd.net-fpx ", " image/vnd.net-fpx ")
            AddLocal("vnd.pco.b16 ", " image/vnd.pco.b16 ")
            AddLocal("vnd.radiance ", " image/vnd.radiance ")
            AddLocal("vnd.sealed.png ", " image/vnd.sealed.png ")
            AddLocal("vnd.sealedmedia.softseal.gif ", " image/vnd.sealedmedia.softseal.gif ")
            AddLocal("vnd.sealedmedia.softseal.jpg ", " image/vnd.sealedmedia.softseal.jpg ")
            AddLocal("vnd.svf ", " image/vnd.svf ")
            AddLocal("vnd.tencent.tap ", " image/vnd.tencent.tap ")
            AddLocal("vnd.valve.source.texture ", " image/vnd.valve.source.texture ")
            AddLocal("vnd.wap.wbmp ", " image/vnd.wap.wbmp ")
            AddLocal("vnd.xiff ", " image/vnd.xiff ")
            AddLocal("vnd.zbrush.pcx ", " image/vnd.zbrush.pcx ")
            AddLocal("wmf ", " image/wmf ")

            Me.AddLocal("bm", "image/bmp")
            Me.AddLocal("rast", "image/cmu-raster")
            Me.AddLocal("ras", "image/cmu-raster")
            Me.AddLocal("fif", "image/fif")
            Me.AddLocal("flo", "image/florian")
            Me.AddLocal("turb", "image/florian")
            Me.AddLocal("g3", "image/g3fax")
            Me.AddLocal("iefs", "image/ief")
            Me.AddLocal("ief", "image/ief")
            Me.AddLocal("jfif", "image/jpeg")
            Me.AddLocal("jpe", "image/jpeg")
            ' "jfif", "jpe", "jpeg" and "jpg" are each paired with "image/pjpeg" after being
            ' paired with "image/jpeg". If spaces are trimmed, "jpg" and "jpeg" also collide with
            ' the padded keys above.
            Me.AddLocal("jfif", "image/pjpeg")
            Me.AddLocal("jpe", "image/pjpeg")
            Me.AddLocal("jpeg", "image/pjpeg")
            Me.AddLocal("jpg", "image/pjpeg")
            Me.AddLocal("jut", "image/jutvision")
            Me.AddLocal("nap", "image/naplps")
            Me.AddLocal("napl", "image/naplps")
            Me.AddLocal("pic", "image/pict")
            Me.AddLocal("pict", "image/pict")
            Me.AddLocal("pn", "image/png")
            Me.AddLocal("tif", "image/tiff")
            Me.AddLocal("mcf", "image/vasa")
            ' "dwg", "dxf" and "svf" are each passed twice, first with "image/vnd.dwg" and then
            ' with "image/dwg". "fpx" repeats the same way with two vnd types.
            Me.AddLocal("dwg", "image/vnd.dwg")
            Me.AddLocal("dxf", "image/vnd.dwg")
            Me.AddLocal("svf", "image/vnd.dwg")
            Me.AddLocal("dwg", "image/dwg")
            Me.AddLocal("dxf", "image/dwg")
            Me.AddLocal("svf", "image/dwg")
            Me.AddLocal("fpx", "image/vnd.fpx")
            Me.AddLocal("fpx", "image/vnd.net-fpx")
            Me.AddLocal("rf", "image/vnd.rn-realflash")
            Me.AddLocal("rp", "image/vnd.rn-realpix")
            Me.AddLocal("wbmp", "image/vnd.wap.wbmp")
            Me.AddLocal("xif", "image/vnd.xiff")
            Me.AddLocal("ico", "image/icon")
            Me.AddLocal("art", "image/jg")
            Me.AddLocal("jps", "image/jps")
            Me.AddLocal("niff", "image/niff")
            Me.AddLocal("nif", "image/niff")
            Me.AddLocal("pcx", "image/pcx")
            Me.AddLocal("pct", "image/pict")
            Me.AddLocal("pnm", "image/portable-anymap")
            Me.AddLocal("pbm", "image/portable-bitmap")
            Me.AddLocal("pgm", "image/portable-graymap")
            Me.AddLocal("ppm", "image/portable-pixmap")
            Me.AddLocal("qif", "image/quicktime")
            Me.AddLocal("qti", "image/quicktime")
            Me.AddLocal("qtif", "image/quicktime")
            Me.AddLocal("rgb", "image/rgb")
            ' "bmp" without a space is not the same string as "bmp " in the first run, so both
            ' pairs are passed separately.
            Me.AddLocal("bmp", "image/windows-bmp")
            ' "rgb" was paired with "image/rgb" two lines up and is now paired with
            ' "image/xbitmap". "xpm" and "xwd" follow the same repeat-with-another-type pattern
            ' below.
            Me.AddLocal("rgb", "image/xbitmap")
            Me.AddLocal("xbm", "image/xbm")
            Me.AddLocal("pm", "image/xpixmap")
            Me.AddLocal("xpm", "image/xpixmap")
            Me.AddLocal("xpm", "image/xpm")
            Me.AddLocal("xwd", "image/xwd")
            Me.AddLocal("xwd", "image/xwindowdump")
            ' These three keys carry a trailing space, unlike the rest of this run. The type
            ' strings for them carry none.
            Me.AddLocal("raw ", "image/raw")
            Me.AddLocal("cr2 ", "image/cr2")
            Me.AddLocal("arw ", "image/arv")


        End Sub
        ''' <summary>
        ''' Message keys and types are both padded on each side. The last three keys are
        ''' extension-like names rather than subtypes, and all of them share " message/rfc822 " with
        ''' the " rfc822 " key.
        ''' </summary>
        Private Sub CargaMessage()
            AddLocal(" CPIM ", " message/CPIM ")
            AddLocal(" delivery-status ", " message/delivery-status ")
            AddLocal(" disposition-notification ", " message/disposition-notification ")
            AddLocal(" example ", " message/example ")
            AddLocal(" external-body ", " message/external-body ")
            AddLocal(" feedback-report ", " message/feedback-report ")
            AddLocal(" global ", " message/global ")
            AddLocal(" global-delivery-status ", " message/global-delivery-status ")
            AddLocal(" global-disposition-notification ", " message/global-disposition-notification ")
            AddLocal(" global-headers ", " message/global-headers ")
            AddLocal(" http ", " message/http ")
            AddLocal(" imdn+xml ", " message/imdn+xml ")
            AddLocal(" partial ", " message/partial ")
            AddLocal(" rfc822 ", " message/rfc822 ")
            AddLocal(" s-http ", " message/s-http ")
            AddLocal(" sip ", " message/sip ")
            AddLocal(" sipfrag ", " message/sipfrag ")
            AddLocal(" tracking-status ", " message/tracking-status ")
            AddLocal(" vnd.wfa.wsc ", " message/vnd.wfa.wsc ")
            AddLocal(" mht ", " message/rfc822 ")
            AddLocal(" mhtm ", " message/rfc822 ")
            AddLocal(" mime ", " message/rfc822 ")
        End Sub
        ''' <summary>
        ''' Subtype keys are padded on both sides and their types carry a trailing space. " igs "
        ''' and " dwf " are padded keys with unpadded types, and the last three keys are bare
        ''' extensions with unpadded types.
        ''' </summary>
        Private Sub CargaModel()
            AddLocal(" 3mf ", "model/3mf ")
            AddLocal(" e57 ", "model/e57 ")
            AddLocal(" example ", "model/example ")
            AddLocal(" gltf-binary ", "model/gltf-binary ")
            AddLocal(" gltf+json ", "model/gltf+json ")
            AddLocal(" iges ", "model/iges ")
            AddLocal(" mesh ", "model/mesh ")
            AddLocal(" mtl ", "model/mtl ")
            AddLocal(" obj ", "model/obj ")
            AddLocal(" step ", "model/step ")
            AddLocal(" step+xml ", "model/step+xml ")
            AddLocal(" step+zip ", "model/step+zip ")
            AddLocal(" step-xml+zip ", "model/step-xml+zip ")
            AddLocal(" stl ", "model/stl ")
            AddLocal(" vnd.collada+xml ", "model/vnd.collada+xml ")
            AddLocal(" vnd.dwf ", "model/vnd.dwf ")
            AddLocal(" vnd.flatland.3dml ", "model/vnd.flatland.3dml ")
            AddLocal(" vnd.gdl ", "model/vnd.gdl ")
            AddLocal(" vnd.gs-gdl ", "model/vnd.gs-gdl ")
            AddLocal(" vnd.gtw ", "model/vnd.gtw ")
            AddLocal(" vnd.moml+xml ", "model/vnd.moml+xml ")
            AddLocal(" vnd.mts ", "model/vnd.mts ")
            AddLocal(" vnd.opengex ", "model/vnd.opengex ")
            AddLocal(" vnd.parasolid.transmit.binary ", "model/vnd.parasolid.transmit.binary ")
            AddLocal(" vnd.parasolid.transmit.text ", "model/vnd.parasolid.transmit.text ")
            AddLocal(" vnd.pytha.pyox ", "model/vnd.pytha.pyox ")
            AddLocal(" vnd.rosette.annotated-data-model ", "model/vnd.rosette.annotated-data-model ")
            AddLocal(" vnd.sap.vds ", "model/vnd.sap.vds ")
            AddLocal(" vnd.usdz+zip ", "model/vnd.usdz+zip ")
            AddLocal(" vnd.valve.source.compiled-map ", "model/vnd.valve.source.compiled-map ")
            AddLocal(" vnd.vtu ", "model/vnd.vtu ")
            AddLocal(" vrml ", "model/vrml ")
            AddLocal(" x3d-vrml ", "model/x3d-vrml ")
            AddLocal(" x3d+fastinfoset ", "model/x3d+fastinfoset ")
            AddLocal(" x3d+xml ", "model/x3d+xml ")
            AddLocal(" igs ", "model/iges")
            AddLocal(" dwf ", "model/vnd.dwf")
            AddLocal("wrl", "model/vrml")
            AddLocal("wrz", "model/vrml")
            AddLocal("pov", "model/pov")
        End Sub

        ''' <summary>
        ''' Subtype keys are padded on both sides. The last five keys are bare names, and "zip" and
        ''' "db" share one type string.
        ''' </summary>
        Private Sub CargaMultipart()
            AddLocal(" alternative ", "multipart/alternative ")
            AddLocal(" appledouble ", "multipart/appledouble ")
            AddLocal(" byteranges ", "multipart/byteranges ")
            AddLocal(" digest ", "multipart/digest ")
            AddLocal(" encrypted ", "multipart/encrypted ")
            AddLocal(" example ", "multipart/example ")
            AddLocal(" form-data ", "multipart/form-data ")
            AddLocal(" header-set ", "multipart/header-set ")
            ' This type string starts with a space, unlike the other multipart types here.
            AddLocal(" mixed ", " multipart/mixed ")
            AddLocal(" multilingual ", "multipart/multilingual ")
            AddLocal(" parallel ", "multipart/parallel ")
            AddLocal(" related ", "multipart/related ")
            AddLocal(" report ", "multipart/report ")
            AddLocal(" signed ", "multipart/signed ")
            ' This type string has no trailing space, unlike its neighbours. "package" below is
            ' the same.
            AddLocal(" vnd.bint.med-plus ", "multipart/vnd.bint.med-plus")
            AddLocal(" voice-message ", "multipart/voice-message ")
            AddLocal(" x-mixed-replace ", "multipart/x-mixed-replace ")
            AddLocal("gzip", "multipart/gzip ")
            AddLocal("usta", "multipart/ustar ")
            AddLocal("zip", "multipart/zip ")
            AddLocal("db", "multipart/zip ")
            AddLocal("package", "multipart/zip-compressed")
        End Sub



#End Region



    End Class

End Namespace
