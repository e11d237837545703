/*
 * Scales and re-encodes System.Drawing bitmaps, returning either a new image object or an
 * in-memory stream of encoded bytes. Each operation takes a height and width pair. When both are
 * nonzero it uses them as given. When exactly one is nonzero it hands off to a SizeType overload
 * that derives the other side from the source aspect ratio, and when both are zero it throws
 * NotImplementedException. A format string picks PNG, GIF, JPEG, BMP or WMF, and empty or
 * unrecognised strings fall back to PNG. The only instance state is input_JpegQualityLevel, which
 * only the JPEG branches of GetConverted and GetConvertedAsMemoryStream read.
 */
namespace bradavel.misc.imaging {

    using System;
    using System.IO;
    using System.Drawing;
    using System.Drawing.Imaging;

    public class clsImaging {

        /// <summary>
        /// JPEG quality as text, matched exactly and case-sensitively against the twenty strings
        /// "5L" through "100L" in steps of five; each match sets the encoder Quality parameter to
        /// that number. Defaults to "100L".
        /// </summary>
        public string input_JpegQualityLevel = "100L";

        public clsImaging() {

        }

        /// <summary>
        /// Stores the quality text for later JPEG conversions without checking it, so a string
        /// outside the recognised set selects none of the quality cases.
        /// </summary>
        public clsImaging(String _JpegQualityLevel) {

            this.input_JpegQualityLevel = _JpegQualityLevel;

        }

        //RESIZING
        public ImageCodecInfo GetEncoder(ImageFormat _ImageFormat) {

            // Returns the first codec from the GetImageDecoders list whose FormatID equals the
            // requested format's Guid; the JPEG branches pass this codec to Bitmap.Save together
            // with the quality parameters.
            foreach (ImageCodecInfo codec in ImageCodecInfo.GetImageDecoders()) {

                if (codec.FormatID == _ImageFormat.Guid) {
                    return codec;
                }
            }

            // Reached only when no listed codec matches the format, so callers get
            // NotImplementedException instead of a null codec.
            throw new NotImplementedException();

        }

        /// <summary>
        /// Entry point where zero means "derive this side from the other": height 0 with width 120
        /// becomes a width-driven proportional thumbnail.
        /// </summary>
        public Image GetThumbnail(Bitmap _Bitmap, Int32 _Height, Int32 _Width) {

            if (_Height != 0 && _Width != 0) {
                // Both sides given, so the source aspect ratio is not kept; GetThumbnailImage
                // takes width first, then height.
                return _Bitmap.GetThumbnailImage(_Width, _Height, null, IntPtr.Zero);
            } else if (_Height != 0 && _Width == 0) {
                return this.GetThumbnail(_Bitmap, SizeType.Height, _Height);
            } else if (_Height == 0 && _Width != 0) {
                return this.GetThumbnail(_Bitmap, SizeType.Width, _Width);
            } else {
                // With both sides zero there is nothing to scale by, so the call fails with
                // NotImplementedException.
                throw new NotImplementedException();
            }

        }

        /// <summary>
        /// Fixes one side to _SizeLenght and scales the other by the same factor, keeping the
        /// source proportions; a SizeType other than Height or Width leaves both sides at the
        /// source size.
        /// </summary>
        public Image GetThumbnail(Bitmap _Bitmap, SizeType _SizeType, Int32 _SizeLenght) {

            // Starting from the source size is what keeps an unmatched SizeType unchanged.
            int HT = _Bitmap.Size.Height;
            int WT = _Bitmap.Size.Width;

            if (_SizeType == SizeType.Height) {
                HT = _SizeLenght;
                // Divides the source width by the shrink factor height/target in decimal
                // arithmetic, then Convert.ToInt32 rounds to the nearest integer, halves going to
                // the even neighbour. Example: 800x600 with height 300 gives factor 600/300 = 2,
                // so width 800/2 = 400; 7x3 with height 2 gives 7/1.5 = 4.67, rounded to 5. A
                // target of zero throws DivideByZeroException.
                WT = Convert.ToInt32(Convert.ToDecimal(_Bitmap.Size.Width) / (Convert.ToDecimal(_Bitmap.Size.Height) / Convert.ToDecimal(_SizeLenght)));
            }

            if (_SizeType == SizeType.Width) {
                WT = _SizeLenght;
                // Mirror of the height case: 640x480 with width 100 gives factor 640/100 = 6.4, so
                // height 480/6.4 = 75.
                HT = Convert.ToInt32(Convert.ToDecimal(_Bitmap.Size.Height) / (Convert.ToDecimal(_Bitmap.Size.Width) / Convert.ToDecimal(_SizeLenght)));
            }

            // Width is passed before height here, matching the GetThumbnailImage parameter order.
            return _Bitmap.GetThumbnailImage(WT, HT, null, IntPtr.Zero);

        }

        /// <summary>
        /// Same dispatch as the int-based GetThumbnail, but scales through the Bitmap(Image, width,
        /// height) constructor, which returns a new full bitmap rather than a thumbnail image.
        /// </summary>
        public Bitmap GetImageResized(Bitmap _Bitmap, Int32 _Height, Int32 _Width) {

            if (_Height != 0 && _Width != 0) {
                return new Bitmap(_Bitmap, _Width, _Height);
            } else if (_Height != 0 && _Width == 0) {
                return this.GetImageResized(_Bitmap, SizeType.Height, _Height);
            } else if (_Height == 0 && _Width != 0) {
                return this.GetImageResized(_Bitmap, SizeType.Width, _Width);
            } else {
                throw new NotImplementedException();
            }

        }

        /// <summary>
        /// Same proportional arithmetic and rounding as the SizeType GetThumbnail overload; only
        /// the final scaling call differs.
        /// </summary>
        public Bitmap GetImageResized(Bitmap _Bitmap, SizeType _SizeType, Int32 _SizeLenght) {

            int HT = _Bitmap.Size.Height;
            int WT = _Bitmap.Size.Width;

            if (_SizeType == SizeType.Height) {
                HT = _SizeLenght;
                WT = Convert.ToInt32(Convert.ToDecimal(_Bitmap.Size.Width) / (Convert.ToDecimal(_Bitmap.Size.Height) / Convert.ToDecimal(_SizeLenght)));
            }

            if (_SizeType == SizeType.Width) {
                WT = _SizeLenght;
                HT = Convert.ToInt32(Convert.ToDecimal(_Bitmap.Size.Height) / (Convert.ToDecimal(_Bitmap.Size.Width) / Convert.ToDecimal(_SizeLenght)));
            }

            // The Bitmap constructor also takes width before height.
            return new Bitmap(_Bitmap, WT, HT);

        }

        //CONVERSION
        public Image GetConverted(Bitmap _Bitmap, String _ImageFormat) {

            // The encoded bytes are buffered here only long enough to be decoded again, so the
            // returned image carries the chosen format's encoding, such as JPEG compression loss.
            using (System.IO.MemoryStream _MemoryStream = new System.IO.MemoryStream()) {

                // Format names are compared in lower case, so "PNG" and "png" match alike; a null
                // format throws from ToLower before anything is saved.
                switch (_ImageFormat.ToLower()) {

                    // An empty format falls through to the PNG case, the same result as the
                    // default branch.
                    case "":

                    case "png":
                        _Bitmap.Save(_MemoryStream, ImageFormat.Png);
                        _MemoryStream.Position = 0;
                        break;

                    case "gif":
                        _Bitmap.Save(_MemoryStream, ImageFormat.Gif);
                        _MemoryStream.Position = 0;
                        break;

                    case "jpg":

                    case "jpeg":

                        // A single parameter slot, filled by the quality switch below with the
                        // level named by input_JpegQualityLevel.
                        EncoderParameters myEncoderParameters = new EncoderParameters(1);

                        // Exact string match: "50L" selects quality 50, while "50", "50l" or "52L"
                        // match no case.
                        switch (input_JpegQualityLevel) {

                            case "5L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 5L);
                                break;
                            case "10L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 10L);
                                break;
                            case "15L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 15L);
                                break;
                            case "20L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 20L);
                                break;
                            case "25L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 25L);
                                break;
                            case "30L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 30L);
                                break;
                            case "35L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 35L);
                                break;
                            case "40L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 40L);
                                break;
                            case "45L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 45L);
                                break;
                            case "50L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 50L);
                                break;
                            case "55L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 55L);
                                break;
                            case "60L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 60L);
                                break;
                            case "65L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 65L);
                                break;
                            case "70L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 70L);
                                break;
                            case "75L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 75L);
                                break;
                            case "80L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 80L);
                                break;
                            case "85L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 85L);
                                break;
                            case "90L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90L);
                                break;
                            case "95L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 95L);
                                break;
                            case "100L":
                                myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 100L);
                                break;

                        }

                        // Saving through the codec from GetEncoder is what lets the encoder
                        // parameters apply; the Save overload that takes only an ImageFormat has
                        // no place for them.
                        _Bitmap.Save(_MemoryStream, this.GetEncoder(ImageFormat.Jpeg), myEncoderParameters);
                        // ToArray below copies the whole buffer regardless of Position, so this
                        // rewind does not change the decoded result.
                        _MemoryStream.Position = 0;
                        break;

                    case "bmp":
                        _Bitmap.Save(_MemoryStream, ImageFormat.Bmp);
                        _MemoryStream.Position = 0;
                        break;

                    case "wmf":
                        _Bitmap.Save(_MemoryStream, ImageFormat.Wmf);
                        _MemoryStream.Position = 0;
                        break;

                    // Any other format name, such as "tiff", is saved as PNG.
                    default:
                        _Bitmap.Save(_MemoryStream, ImageFormat.Png);
                        _MemoryStream.Position = 0;
                        break;
                }

                // Decodes a copy of the freshly written bytes. GDI+ needs the source stream kept
                // open for the bitmap's lifetime, and the using block disposes this one when the
                // method returns.
                return new Bitmap(new System.IO.MemoryStream(_MemoryStream.ToArray()));

            }

        }

        /// <summary>
        /// Returns the thumbnail as encoded bytes in a new MemoryStream that the caller owns and
        /// must dispose, since nothing here closes it.
        /// </summary>
        public MemoryStream GetThumbnailAsMemoryStream(Bitmap _Bitmap, String _ImageFormat, Int32 _Height, Int32 _Width) {

            if (_Height != 0 && _Width != 0) {

                MemoryStream _MemoryStream = new MemoryStream();

                switch (_ImageFormat.ToLower()) {

                    case "":

                    case "png":
                        _Bitmap.GetThumbnailImage(_Width, _Height, null, IntPtr.Zero).Save(_MemoryStream, ImageFormat.Png);
                        // Save leaves the stream at its end; rewinding lets the caller read the
                        // encoded bytes from the start.
                        _MemoryStream.Position = 0;
                        break;

                    case "gif":
                        _Bitmap.GetThumbnailImage(_Width, _Height, null, IntPtr.Zero).Save(_MemoryStream, ImageFormat.Gif);
                        _MemoryStream.Position = 0;
                        break;

                    case "jpg":

                    case "jpeg":
                        // JPEG is saved here with the default encoder settings, so
                        // input_JpegQualityLevel has no effect on thumbnails.
                        _Bitmap.GetThumbnailImage(_Width, _Height, null, IntPtr.Zero).Save(_MemoryStream, ImageFormat.Jpeg);
                        _MemoryStream.Position = 0;
                        break;

                    case "bmp":
                        _Bitmap.GetThumbnailImage(_Width, _Height, null, IntPtr.Zero).Save(_MemoryStream, ImageFormat.Bmp);
                        _MemoryStream.Position = 0;
                        break;

                    case "wmf":
                        _Bitmap.GetThumbnailImage(_Width, _Height, null, IntPtr.Zero).Save(_MemoryStream, ImageFormat.Wmf);
                        _MemoryStream.Position = 0;
                        break;

                    default:
                        _Bitmap.GetThumbnailImage(_Width, _Height, null, IntPtr.Zero).Save(_MemoryStream, ImageFormat.Png);
                        _MemoryStream.Position = 0;
                        break;

                }

                return _MemoryStream;

            } else if (_Height != 0 && _Width == 0) {
                // One side zero: hand off to the proportional overload, which derives the missing
                // side and encodes in the same format.
                return this.GetThumbnailAsMemoryStream(_Bitmap, _ImageFormat, SizeType.Height, _Height);
            } else if (_Height == 0 && _Width != 0) {
                return this.GetThumbnailAsMemoryStream(_Bitmap, _ImageFormat, SizeType.Width, _Width);
            } else {
                // Both sides zero cannot be sized and throws NotImplementedException.
                throw new NotImplementedException();
            }

        }

        /// <summary>
        /// Combines the proportional sizing used by GetThumbnail with the format switch of the
        /// int-based stream overload, encoding one thumbnail into a new rewound stream.
        /// </summary>
        public MemoryStream GetThumbnailAsMemoryStream(Bitmap _Bitmap, String _ImageFormat, SizeType _SizeType, Int32 _SizeLenght) {

            int HT = _Bitmap.Size.Height;
            int WT = _Bitmap.Size.Width;

            if (_SizeType == SizeType.Height) {
                HT = _SizeLenght;
                // Same rounding as elsewhere: 1024x768 with height 100 gives factor 7.68, so width
                // 1024/7.68 = 133.33, rounded to 133.
                WT = Convert.ToInt32(Convert.ToDecimal(_Bitmap.Size.Width) / (Convert.ToDecimal(_Bitmap.Size.Height) / Convert.ToDecimal(_SizeLenght)));
            }

            if (_SizeType == SizeType.Width) {
                WT = _SizeLenght;
                HT = Convert.ToInt32(Convert.ToDecimal(_Bitmap.Size.Height) / (Convert.ToDecimal(_Bitmap.Size.Width) / Convert.ToDecimal(_SizeLenght)));
            }

            // Created only after sizing, so a DivideByZeroException from a zero _SizeLenght is
            // thrown before any stream exists.
            MemoryStream _MemoryStream = new MemoryStream();

            switch (_ImageFormat.ToLower()) {

                case "":

                case "png":
                    _Bitmap.GetThumbnailImage(WT, HT, null, IntPtr.Zero).Save(_MemoryStream, ImageFormat.Png);
                    _MemoryStream.Position = 0;
                    break;

                case "gif":
                    _Bitmap.GetThumbnailImage(WT, HT, null, IntPtr.Zero).Save(_MemoryStream, ImageFormat.Gif);
                    _MemoryStream.Position = 0;
                    break;

                case "jpg":

                case "jpeg":
                    // Default JPEG settings again; the instance quality level is not read.
                    _Bitmap.GetThumbnailImage(WT, HT, null, IntPtr.Zero).Save(_MemoryStream, ImageFormat.Jpeg);
                    _MemoryStream.Position = 0;
                    break;

                case "bmp":
                    _Bitmap.GetThumbnailImage(WT, HT, null, IntPtr.Zero).Save(_MemoryStream, ImageFormat.Bmp);
                    _MemoryStream.Position = 0;
                    break;

                case "wmf":
                    _Bitmap.GetThumbnailImage(WT, HT, null, IntPtr.Zero).Save(_MemoryStream, ImageFormat.Wmf);
                    _MemoryStream.Position = 0;
                    break;

                default:
                    _Bitmap.GetThumbnailImage(WT, HT, null, IntPtr.Zero).Save(_MemoryStream, ImageFormat.Png);
                    _MemoryStream.Position = 0;
                    break;

            }

            return _MemoryStream;

        }

        /// <summary>
        /// Stream counterpart of GetImageResized: the scaled bitmap is encoded into a new, rewound
        /// MemoryStream for the caller to read and dispose.
        /// </summary>
        public MemoryStream GetImageResizedAsMemoryStream(Bitmap _Bitmap, String _ImageFormat, Int32 _Height, Int32 _Width) {

            if (_Height != 0 && _Width != 0) {

                MemoryStream _MemoryStream = new MemoryStream();

                switch (_ImageFormat.ToLower()) {

                    case "":

                    case "png":
                        new Bitmap(_Bitmap, _Width, _Height).Save(_MemoryStream, ImageFormat.Png);
                        _MemoryStream.Position = 0;
                        break;

                    case "gif":
                        new Bitmap(_Bitmap, _Width, _Height).Save(_MemoryStream, ImageFormat.Gif);
                        _MemoryStream.Position = 0;
                        break;

                    case "jpg":

                    case "jpeg":
                        // Uses default JPEG settings, unlike GetConvertedAsMemoryStream.
                        new Bitmap(_Bitmap, _Width, _Height).Save(_MemoryStream, ImageFormat.Jpeg);
                        _MemoryStream.Position = 0;
                        break;

                    case "bmp":
                        new Bitmap(_Bitmap, _Width, _Height).Save(_MemoryStream, ImageFormat.Bmp);
                        _MemoryStream.Position = 0;
                        break;

                    case "wmf":
                        new Bitmap(_Bitmap, _Width, _Height).Save(_MemoryStream, ImageFormat.Wmf);
                        _MemoryStream.Position = 0;
                        break;

                    default:
                        new Bitmap(_Bitmap, _Width, _Height).Save(_MemoryStream, ImageFormat.Png);
                        _MemoryStream.Position = 0;
                        break;

                }

                return _MemoryStream;

            } else if (_Height != 0 && _Width == 0) {
                // One side zero: the proportional overload derives the other side before encoding.
                return this.GetImageResizedAsMemoryStream(_Bitmap, _ImageFormat, SizeType.Height, _Height);
            } else if (_Height == 0 && _Width != 0) {
                return this.GetImageResizedAsMemoryStream(_Bitmap, _ImageFormat, SizeType.Width, _Width);
            } else {
                throw new NotImplementedException();
            }

        }

        /// <summary>
        /// Proportional stream variant. WT and HT are computed exactly as in GetImageResized, then
        /// a scaled bitmap is built and encoded in the requested format.
        /// </summary>
        public MemoryStream GetImageResizedAsMemoryStream(Bitmap _Bitmap, String _ImageFormat, SizeType _SizeType, Int32 _SizeLenght) {

            int HT = _Bitmap.Size.Height;
            int WT = _Bitmap.Size.Width;

            if (_SizeType == SizeType.Height) {
                HT = _SizeLenght;
                // Example: 300x200 with height 50 gives factor 200/50 = 4, so width 300/4 = 75.
                WT = Convert.ToInt32(Convert.ToDecimal(_Bitmap.Size.Width) / (Convert.ToDecimal(_Bitmap.Size.Height) / Convert.ToDecimal(_SizeLenght)));
            }

            if (_SizeType == SizeType.Width) {
                WT = _SizeLenght;
                HT = Convert.ToInt32(Convert.ToDecimal(_Bitmap.Size.Height) / (Convert.ToDecimal(_Bitmap.Size.Width) / Convert.ToDecimal(_SizeLenght)));
            }

            MemoryStream _MemoryStream = new MemoryStream();

            switch (_ImageFormat.ToLower()) {

                case "":

                case "png":
                    new Bitmap(_Bitmap, WT, HT).Save(_MemoryStream, ImageFormat.Png);
                    _MemoryStream.Position = 0;
                    break;

                case "gif":
                    new Bitmap(_Bitmap, WT, HT).Save(_MemoryStream, ImageFormat.Gif);
                    _MemoryStream.Position = 0;
                    break;

                case "jpg":

                case "jpeg":
                    new Bitmap(_Bitmap, WT, HT).Save(_MemoryStream, ImageFormat.Jpeg);
                    _MemoryStream.Position = 0;
                    break;

                case "bmp":
                    new Bitmap(_Bitmap, WT, HT).Save(_MemoryStream, ImageFormat.Bmp);
                    _MemoryStream.Position = 0;
                    break;

                case "wmf":
                    new Bitmap(_Bitmap, WT, HT).Save(_MemoryStream, ImageFormat.Wmf);
                    _MemoryStream.Position = 0;
                    break;

                default:
                    new Bitmap(_Bitmap, WT, HT).Save(_MemoryStream, ImageFormat.Png);
                    _MemoryStream.Position = 0;
                    break;

            }

            return _MemoryStream;

        }

        /// <summary>
        /// Re-encodes the bitmap at its own size into a new MemoryStream positioned at 0. Unlike
        /// GetConverted, it returns the encoded bytes instead of decoding them back, and the caller
        /// disposes the stream.
        /// </summary>
        public MemoryStream GetConvertedAsMemoryStream(Bitmap _Bitmap, String _ImageFormat) {

            MemoryStream _MemoryStream = new MemoryStream();

            switch (_ImageFormat.ToLower()) {

                case "":

                case "png":
                    _Bitmap.Save(_MemoryStream, ImageFormat.Png);
                    _MemoryStream.Position = 0;
                    break;

                case "gif":
                    _Bitmap.Save(_MemoryStream, ImageFormat.Gif);
                    _MemoryStream.Position = 0;
                    break;

                case "jpg":

                case "jpeg":

                    EncoderParameters myEncoderParameters = new EncoderParameters(1);

                    // Same exact-match table as GetConverted, reading this instance's
                    // input_JpegQualityLevel.
                    switch (input_JpegQualityLevel) {

                        case "5L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 5L);
                            break;
                        case "10L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 10L);
                            break;
                        case "15L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 15L);
                            break;
                        case "20L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 20L);
                            break;
                        case "25L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 25L);
                            break;
                        case "30L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 30L);
                            break;
                        case "35L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 35L);
                            break;
                        case "40L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 40L);
                            break;
                        case "45L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 45L);
                            break;
                        case "50L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 50L);
                            break;
                        case "55L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 55L);
                            break;
                        case "60L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 60L);
                            break;
                        case "65L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 65L);
                            break;
                        case "70L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 70L);
                            break;
                        case "75L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 75L);
                            break;
                        case "80L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 80L);
                            break;
                        case "85L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 85L);
                            break;
                        case "90L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 90L);
                            break;
                        case "95L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 95L);
                            break;
                        case "100L":
                            myEncoderParameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 100L);
                            break;

                    }

                    // The codec lookup runs on a fresh instance; GetEncoder reads no instance
                    // fields, so it finds the same codec as this.GetEncoder, while the quality
                    // still comes from this instance's parameters.
                    _Bitmap.Save(_MemoryStream, new clsImaging().GetEncoder(ImageFormat.Jpeg), myEncoderParameters);
                    _MemoryStream.Position = 0;
                    break;

                case "bmp":
                    _Bitmap.Save(_MemoryStream, ImageFormat.Bmp);
                    _MemoryStream.Position = 0;
                    break;

                case "wmf":
                    _Bitmap.Save(_MemoryStream, ImageFormat.Wmf);
                    _MemoryStream.Position = 0;
                    break;

                // Unrecognised format names are encoded as PNG, as in the other switches.
                default:
                    _Bitmap.Save(_MemoryStream, ImageFormat.Png);
                    _MemoryStream.Position = 0;
                    break;

            }

            // Returned rewound, so the caller can read or copy it from the first byte.
            return _MemoryStream;

        }

    }

}
