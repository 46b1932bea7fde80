''' <summary>
''' Supplies built-in stop words for five languages (German, English, French, Italian and Spanish),
''' each kept as one comma-separated constant. CopyStopWords feeds every constant through CopyToList
''' with a two-letter language tag, which turns each entry into a Stopword appended to the caller's
''' list. No filtering, de-duplication or case folding happens here; the lists keep mixed case and
''' case-variant pairs as written. StopWordCache lower-cases the words and keeps one entry per
''' lower-cased word.
''' </summary>
Public Class DefaultWordList
    ''' <summary>
    ''' Entries are separated only by commas, with no spaces, because CopyToList splits on the comma
    ''' alone and keeps every character between commas. This list has capitalised and lower-case
    ''' forms of the same word, such as "Ihre" and "ihre"; both are appended, and the lower-casing
    ''' cache later treats them as one key. It also ends with two non-grammatical words, "erfindung"
    ''' and "patentanspruch", so they are filtered like function words.
    ''' </summary>
    Private Const stopwords_de As String = "ab,dann,des,es,ihnen,keinem,obgleich,sondern,welchem,aber,daran,desselben,etwa,ihr,keinen,oder,sonst,welchen,allein,darauf,dessen,etwas,ihre,keiner,ohne,soviel,welcher,als,daraus,dich,euch,Ihre,keines,paar,soweit,welches,also,darin,die,euer,ihrem,man,sehr,über,wem,am,darüber,dies,eure,Ihrem,mehr,sei,um,wen,an,darum,diese,eurem,ihren,mein,sein,und,wenn,auch,darunter,dieselbe,euren,Ihren,meine,seine,uns,wer,auf,das,dieselben,eurer,Ihrer,meinem,seinem,unser,weshalb,aus,dasselbe,diesem,eures,ihrer,meinen,seinen,unsre,wessen,außer,daß,diesen,für,ihres,meiner,seiner,unsrem,wie,bald,davon,dieser,fürs,Ihres,meines,seines,unsren,wir,bei,davor,dieses,ganz,im,mich,seit,unsrer,wo,beim,dazu,dir,gar,in,mir,seitdem,unsres,womit,bin,dazwischen,doch,gegen,ist,mit,selbst,vom,zu,bis,dein,dort,genau,ja,nach,sich,von,zum,bißchen,deine,du,gewesen,je,nachdem,Sie,vor,zur,bist,deinem,ebenso,her,jedesmal,nämlich,sie,während,zwar,da,deinen,ehe,herein,jedoch,neben,sind,war,zwischen,dabei,deiner,ein,herum,jene,nein,so,wäre,dadurch,deines,eine,hin,jenem,nicht,sogar,wären,dafür,dem,einem,hinter,jenen,nichts,solch,warum,dagegen,demselben,einen,hintern,jener,noch,solche,was,dahinter,den,einer,ich,jenes,nun,solchem,wegen,damit,denn,eines,ihm,kaum,nur,solchen,weil,danach,der,entlang,ihn,kein,ob,solcher,weit,daneben,derselben,er,Ihnen,keine,ober,solches,welche,durch,wird,werd,wurde,wurden,wirst,wurded,indem,werden,alle,andere,erfindung,patentanspruch"
    ''' <summary>
    ''' Like the German list, this one ends with domain words such as "invention" and "claim", so
    ''' they are dropped as stop words too.
    ''' </summary>
    Private Const stopwords_en As String = "a,did,in,only,then,where,all,do,into,onto,there,whether,almost,does,is,or,therefore,which,also,either,it,our,these,while,although,for,its,ours,they,who,an,from,just,s,this,whose,and,had,ll,shall,those,why,any,has,me,she,though,will,are,have,might,should,through,with,as,having,Mr,since,thus,would,at,he,Mrs,so,to,yet,be,her,Ms,some,too,you,because,here,my,still,until,your,been,hers,no,such,ve,yours,both,him,non,t,very,but,his,nor,than,was,by,how,not,that,we,can,however,of,the,were,could,i,on,their,what,d,if,one,them,when,invention,claim,herein,being"
    Private Const stopwords_fr As String = "a,celles,dessus,jusque,ne,quelle,tant,afin,celui,dès,la,ni,quelqu'un,te,ailleurs,cependant,donc,laquelle,non,quelqu'une,telle,ainsi,certain,donné,là,nos,quelque,telles,alors,certaine,dont,le,notamment,quelques-unes,tes,après,certaines,du,lequel,notre,quelques-uns,tienne,attendant,certains,duquel,les,notres,quels,tiennes,au,ces,durant,lesquelles,nôtre,qui,tiens,aucun,cet,elle,lesquels,nôtres,quiconque,toi,aucune,cette,elles,leur,nous,quoi,ton,au-dessous,ceux,en,leurs,nulle,quoique,toujours,au-dessus,chacun,encore,lors,nulles,sa,tous,auprès,chacune,entre,lorsque,on,sans,toute,auquel,chaque,et,lui,ou,sauf,toutes,aussi,chez,étaient,ma,où,se,très,aussitôt,combien,était,mais,par,selon,trop,autant,comme,étant,malgré,parce,ses,tu,autour,comment,etc,me,parmi,sien,un,aux,concernant,eux,même,plus,sienne,une,auxquelles,dans,furent,mêmes,plusieurs,siennes,vos,auxquels,de,grâce,mes,pour,siens,votre,avec,dedans,hormis,mien,pourquoi,soi,vôtre,à,dehors,hors,mienne,près,soi-même,vôtres,beaucoup,déjà,ici,miennes,puis,soit,vous,ça,delà,il,miens,puisque,sont,vu,ce,depuis,ils,moins,quand,suis,y,ceci,des,jadis,moment,quant,sur,cela,desquelles,je,mon,que,ta,celle,desquels,jusqu,moyennant,quel,tandis"

    ''' <summary>
    ''' Some entries end in an apostrophe, such as "agl'"; the apostrophe is part of the stored word
    ''' because only commas split the list.
    ''' </summary>
    Private Const stopwords_it As String = "a,da,durante,lo,o,seppure,un,affinchè,dachè,e,loro,onde,si,una,agl',dagl',egli,ma,oppure,siccome,uno,agli,dagli,eppure,mentre,ossia,sopra,voi,ai,dai,essere,mio,ovvero,sotto,vostro,al,dal,essi,ne,per,su,all',dall',finché,neanche,perchè,subito,alla,dalla,fino,negl',perciò,sugl',alle,dalle,fra,negli,però,sugli,allo,dallo,giacchè,nei,poichè,sui,anzichè,degl',gl',nel,prima,sul,avere,degli,gli,nell',purchè,sull',bensì,dei,grazie,nella,quand'anche,sulla,che,del,I,nelle,quando,sulle,chi,dell',il,nello,quantunque,sullo,cioè,delle,in,nemmeno,quasi,suo,come,dello,inoltre,neppure,quindi,talchè,comunque,di,io,noi,se,tu,con,dopo,l',nonchè,sebbene,tuo,contro,dove,la,nondimeno,sennonchè,tuttavia,cosa,dunque,le,nostro,senza,tutti"

    Private Const stopwords_es As String = "a,con,él,mismos,otros,suyos,vuestra,acá,conmigo,esa,mucha,para,tal,vuestras,ahí,consigo,esas,muchas,parecer,tales,vuestro,ajena,contigo,ese,muchísima,poca,tan,vuestros,ajenas,cualquier,esos,muchísimas,pocas,tanta,y,ajeno,cualquiera,esta,muchísimo,poco,tantas,yo,ajenos,cualquieras,estar,muchísimos,pocos,tanto,al,cuan,estas,mucho,por,tantos,algo,cuanta,este,muchos,porque,te,alguna,cuantas,estos,muy,que,tener,algunas,cuánta,hacer,nada,querer,ti,alguno,cuántas,hasta,ni,qué,toda,algunos,cuanto,jamás,ninguna,quien,todas,algún,cuantos,junto,ningunas,quienes,todo,allá,cuán,juntos,ninguno,quienesquiera,todos,allí,cuánto,la,ningunos,quienquiera,tomar,aquel,cuántos,las,no,quién,tuya,aquella,de,lo,nos,ser,tuyo,aquellas,dejar,los,nosotras,si,tú,aquello,del,mas,nosotros,siempre,un,aquellos,demasiada,más,nuestra,sí,una,aquí,demasiadas,me,nuestras,sín,unas,cada,demasiado,menos,nuestro,Sr,unos,cierta,demasiados,mía,nuestros,Sra,usted,ciertas,demás,mientras,nunca,Sres,ustedes,cierto,el,mío,os,Sta,varias,ciertos,ella,misma,otra,suya,varios,como,ellas,mismas,otras,suyas,vosotras,cómo,ellos,mismo,otro,suyo,vosotros"

    ''' <summary>
    ''' Appends all five languages in a fixed order (de, en, fr, it, es) to the caller's list
    ''' without clearing it. Calling it twice doubles every entry, and the caller must pass a
    ''' non-null list. Each Stopword keeps IsProject at its default False.
    ''' </summary>
    Public Shared Sub CopyStopWords(list As List(Of Stopword))
        CopyToList(stopwords_de, "de", list)
        CopyToList(stopwords_en, "en", list)
        CopyToList(stopwords_fr, "fr", list)
        CopyToList(stopwords_it, "it", list)
        CopyToList(stopwords_es, "es", list)
    End Sub

    ''' <summary>
    ''' Converts one comma-separated string into Stopword objects tagged with lng and appends them
    ''' to swl in source order. For example, "a,b" with "en" adds two entries, both with Lng "en".
    ''' </summary>
    Public Shared Sub CopyToList(csv As String, lng As String, swl As List(Of Stopword))
        ' Split keeps empty entries, so a doubled or trailing comma would add a Stopword whose
        ' text is empty. Entries are not trimmed, so spaces around a word become part of it.
        For Each sw As String In csv.Split(","c)
            ' Each entry gets a new Stopword object, so changing one entry later never affects
            ' another.
            Dim stp As New Stopword()
            stp.Lng = lng
            stp.StopWord = sw
            swl.Add(stp)
        Next
    End Sub

End Class
